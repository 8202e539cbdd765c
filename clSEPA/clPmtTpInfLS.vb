' Holds the payment type of a direct-debit block: a fixed service level, the local instrument
' (CORE or B2B) and the sequence type. GetXMLNode writes them as PmtTpInf with SvcLvl/Cd,
' LclInstrm/Cd and SeqTp, taking the codes from the enum member names. GetErrorNode writes the
' same tree into an error document. It flags an instrument outside the enum and a sequence type
' that fails the SequenceType1Code pattern, and sets ErrorOccured, which is never cleared.
Imports System.Xml

Public Class clPmtTpInfLS

    ''' <summary>
    ''' Es ist exakt vorgegeben, was hier stehen muss: "SEPA"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SvcLvlCd() As String
        Get
            Return "SEPA"
        End Get
    End Property

    ''' <summary>
    ''' Members start at 1, so the default value 0 of an unset field is not a member. It is written
    ''' as "0" and caught by the check in GetErrorNode.
    ''' </summary>
    Public Enum enLclInstrmCd
        CORE = 1
        B2B = 2
    End Enum

    Private pLclInstrmCd As enLclInstrmCd

    Public Property LclInstrmCd() As enLclInstrmCd
        Get
            Return pLclInstrmCd
        End Get
        Set(ByVal value As enLclInstrmCd)
            pLclInstrmCd = value
        End Set
    End Property

    ''' <summary>
    ''' Member names are written verbatim as the SeqTp code, so renaming a member changes the XML
    ''' output. An unset field holds 0 and is written as "0".
    ''' </summary>
    Public Enum enSeqTp
        FRST = 1
        RCUR = 2
        OOFF = 3
        FNAL = 4
    End Enum

    Private pSeqTp As enSeqTp

    Public Property SeqTp() As enSeqTp
        Get
            Return pSeqTp
        End Get
        Set(ByVal value As enSeqTp)
            pSeqTp = value
        End Set
    End Property

    Public Function GetXMLNode(ByVal MyDocument As XmlDocument) As XmlNode
        Try
            Dim myNode As XmlNode = MyDocument.CreateElement("PmtTpInf")

            Dim myLclInstrNode As XmlNode, myTempLvlNode As XmlNode

            Dim myTempNode As XmlNode = MyDocument.CreateElement("SvcLvl")
            myNode.AppendChild(myTempNode)

            myTempLvlNode = MyDocument.CreateElement("Cd")
            myTempLvlNode.InnerText = SvcLvlCd
            myTempNode.AppendChild(myTempLvlNode)

            myLclInstrNode = MyDocument.CreateElement("LclInstrm")
            myNode.AppendChild(myLclInstrNode)

            myTempLvlNode = MyDocument.CreateElement("Cd")
            ' Enum ToString gives the member name, such as "CORE". An integer cast into the enum
            ' that matches no member gives its digits instead.
            myTempLvlNode.InnerText = LclInstrmCd.ToString
            myLclInstrNode.AppendChild(myTempLvlNode)

            myTempLvlNode = MyDocument.CreateElement("SeqTp")
            myTempLvlNode.InnerText = SeqTp.ToString
            myNode.AppendChild(myTempLvlNode)

            Return myNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, , , , False)
            Return Nothing
        End Try
    End Function

    Private pErrorOccured As Boolean = False

    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property

    Public Function GetErrorNode(ByVal MyErrorDoc As XmlDocument) As XmlNode
        Try
            Dim myErrorNode As XmlNode = MyErrorDoc.CreateElement("PmtTpInf")
            Dim errMsg As String = String.Empty
            Dim myLclInstrNode As XmlNode
            Dim myLclInstrCdNode As XmlNode, myTempLvlNode As XmlNode

            Dim myTempNode As XmlNode = MyErrorDoc.CreateElement("SvcLvl")
            myErrorNode.AppendChild(myTempNode)

            myTempLvlNode = MyErrorDoc.CreateElement("Cd")
            myTempLvlNode.InnerText = SvcLvlCd
            myTempNode.AppendChild(myTempLvlNode)

            myLclInstrNode = MyErrorDoc.CreateElement("LclInstrm")
            myErrorNode.AppendChild(myLclInstrNode)

            myLclInstrCdNode = MyErrorDoc.CreateElement("Cd")
            myLclInstrCdNode.InnerText = LclInstrmCd.ToString
            myLclInstrNode.AppendChild(myLclInstrCdNode)
            ' Catches both an unset field (0) and any integer cast into the enum that matches no
            ' member. The error element is placed inside the Cd element.
            If LclInstrmCd <> enLclInstrmCd.CORE And LclInstrmCd <> enLclInstrmCd.B2B Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("Error")
                myTempErrorNode.InnerText = "@ERROR: Die Lastschriftart kann nur 'CORE' oder 'B2B' sein."
                myLclInstrCdNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            myTempLvlNode = MyErrorDoc.CreateElement("SeqTp")
            myTempLvlNode.InnerText = SeqTp.ToString
            myErrorNode.AppendChild(myTempLvlNode)

            ' Checks the text actually written, so an unset sequence type is validated as "0". The
            ' ErrorRegx element is placed inside SeqTp.
            If sharedFunctions.isValueOK("SeqTp", SeqTp.ToString, _
                                         sharedFunctions.enTypeRegEx.SequenceType1Code, errMsg) = False Then
                Dim myTempErrorNode As XmlNode = MyErrorDoc.CreateElement("ErrorRegx")
                myTempErrorNode.InnerText = "@ERROR: " & errMsg
                myTempLvlNode.AppendChild(myTempErrorNode)
                pErrorOccured = True
            End If

            Return myErrorNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, , , , False)
            Return Nothing
        End Try
    End Function
End Class

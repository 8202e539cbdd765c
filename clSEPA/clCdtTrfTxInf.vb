' Holds the parts of one credit transfer transaction and writes them out as a CdtTrfTxInf XML
' element. Each part starts as its own new instance and can be replaced, except PmtID. GetXMLNode
' adds the parts' nodes in a fixed order and adds RmtInf only when isFilled is true. GetErrorNode
' builds the same tree in a separate error document and then sets ErrorOccured from the parts' own
' flags. ErrorOccured is only meaningful after GetErrorNode has run.
Imports System.Xml
Public Class clCdtTrfTxInf
    ''' <summary>
    ''' PmtID has no setter, so this instance is the one that is always serialized.
    ''' </summary>
    Private pPmtID As New clPmtID()
    Public ReadOnly Property PmtID() As clPmtID
        Get
            Return pPmtID
        End Get
    End Property
    Private pAmt As New clAmt()
    Public Property Amt() As clAmt
        Get
            Return pAmt
        End Get
        Set(ByVal value As clAmt)
            pAmt = value
        End Set
    End Property
    Private pCdtrAgt As New clAgt(enKind.CdtrAgt)
    Public Property CdtrAgt() As clAgt
        Get
            Return pCdtrAgt
        End Get
        Set(ByVal value As clAgt)
            pCdtrAgt = value
        End Set
    End Property
    Private pCdtr As New clPerson(enKind.Cdtr)
    Public Property Cdtr() As clPerson
        Get
            Return pCdtr
        End Get
        Set(ByVal value As clPerson)
            pCdtr = value
        End Set
    End Property
    Private pCdtrAcct As New clAcct(enKind.CdtrAcct)
    Public Property CdtrAcct() As clAcct
        Get
            Return pCdtrAcct
        End Get
        Set(ByVal value As clAcct)
            pCdtrAcct = value
        End Set
    End Property
    ''' <summary>
    ''' RmtInf starts unfilled and is left out of both trees until isFilled reports true.
    ''' </summary>
    Private pRmtInf As New clRmtInf
    Public Property RmtInf() As clRmtInf
        Get
            Return pRmtInf
        End Get
        Set(ByVal value As clRmtInf)
            pRmtInf = value
        End Set
    End Property
    ''' <summary>
    ''' Children are appended in the order PmtID, Amt, CdtrAgt, Cdtr, CdtrAcct, RmtInf, which sets
    ''' the element order in the output. On any exception it logs through WriteErrLog and returns
    ''' Nothing.
    ''' </summary>
    Public Function GetXMLNode(ByVal MyDocument As XmlDocument) As XmlNode
        Try
            Dim CdtTrfTxInfNode As XmlNode
            CdtTrfTxInfNode = MyDocument.CreateElement("CdtTrfTxInf")
            CdtTrfTxInfNode.AppendChild(PmtID.GetXMLNode(MyDocument))
            CdtTrfTxInfNode.AppendChild(Amt.GetXMLNode(MyDocument))
            CdtTrfTxInfNode.AppendChild(CdtrAgt.GetXMLNode(MyDocument))
            CdtTrfTxInfNode.AppendChild(Cdtr.GetXMLNode(MyDocument))
            CdtTrfTxInfNode.AppendChild(CdtrAcct.GetXMLNode(MyDocument))
            If RmtInf.isFilled Then
                CdtTrfTxInfNode.AppendChild(RmtInf.GetXMLNode(MyDocument))
            End If

            Return CdtTrfTxInfNode
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Function
    ''' <summary>
    ''' Only GetErrorNode sets this flag, and nothing clears it, so once it is true it stays true on
    ''' later calls.
    ''' </summary>
    Private pErrorOccured As Boolean = False

    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property
    Public Function GetErrorNode(ByVal MyErrorDoc As XmlDocument) As XmlNode
        Try
            Dim CdtTrfTxInfNode As XmlNode = MyErrorDoc.CreateElement("CdtTrfTxInf")
            CdtTrfTxInfNode.AppendChild(PmtID.GetErrorNode(MyErrorDoc))
            CdtTrfTxInfNode.AppendChild(Amt.GetErrorNode(MyErrorDoc))
            CdtTrfTxInfNode.AppendChild(CdtrAgt.GetErrorNode(MyErrorDoc))
            CdtTrfTxInfNode.AppendChild(Cdtr.GetErrorNode(MyErrorDoc))
            CdtTrfTxInfNode.AppendChild(CdtrAcct.GetErrorNode(MyErrorDoc))
            If RmtInf.isFilled Then
                CdtTrfTxInfNode.AppendChild(RmtInf.GetErrorNode(MyErrorDoc))
            End If
            ' Each part's flag is read after its GetErrorNode call above, so these checks must
            ' stay after the appends. The chain stops at the first true flag, which gives the same
            ' result as an Or. RmtInf's flag is checked even when RmtInf is unfilled.
            If PmtID.ErrorOccured Then
                pErrorOccured = True
            ElseIf Amt.ErrorOccured Then
                pErrorOccured = True
            ElseIf CdtrAgt.ErrorOccured Then
                pErrorOccured = True
            ElseIf Cdtr.ErrorOccured Then
                pErrorOccured = True
            ElseIf CdtrAcct.ErrorOccured Then
                pErrorOccured = True
            ElseIf RmtInf.ErrorOccured Then
                pErrorOccured = True
            End If
            Return CdtTrfTxInfNode
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Function

End Class

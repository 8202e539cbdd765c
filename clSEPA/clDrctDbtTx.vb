' Builds the DrctDbtTx element that holds a transaction's mandate information, once for the output
' document and once for a parallel error document. GetXMLNode and GetErrorNode both hand the work
' to the held clMndtRltdInf and wrap its node. ErrorOccured turns True only inside GetErrorNode,
' so it must be read after that call.
Imports System.Xml

Public Class clDrctDbtTx

    Private pMndtRltdInf As New clMndtRltdInf

    Public Property MndtRltdInf() As clMndtRltdInf
        Get
            Return pMndtRltdInf
        End Get
        Set(ByVal value As clMndtRltdInf)
            pMndtRltdInf = value
        End Set
    End Property

    Public Function GetXMLNode(ByVal MyDocument As XmlDocument) As XmlNode
        Try
            Dim myNode As XmlNode = MyDocument.CreateElement("DrctDbtTx")

            'Verwendete Zahlungsreferenz
            myNode.AppendChild(MndtRltdInf.GetXMLNode(MyDocument))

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
            Dim myErrorNode As XmlNode = MyErrorDoc.CreateElement("DrctDbtTx")
            myErrorNode.AppendChild(MndtRltdInf.GetErrorNode(MyErrorDoc))

            ' The child's flag is read after its GetErrorNode call, because that call is where the
            ' flag gets set. This flag is never cleared, so once True it stays True.
            If MndtRltdInf.ErrorOccured Then pErrorOccured = True

            Return myErrorNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, , , , False)
            Return Nothing
        End Try
    End Function
End Class

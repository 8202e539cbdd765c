' Holds the unstructured remittance text of a payment and renders it as an RmtInf element with a
' single Ustrd child, either plainly or with validation errors attached. The setter cleans the
' text and keeps isFilled in step with it. GetErrorNode checks the stored text for length and
' pattern and records any failure in ErrorOccured.
Imports System.Xml
Imports clSEPA.sharedFunctions

Public Class clRmtInf
    Private pIsFilled As Boolean = False
    Private pUstrd As String = String.Empty
    ''' <summary>
    ''' Set only by GetErrorNode and never reset here, so it reflects every check run since
    ''' construction.
    ''' </summary>
    Private pErrorOccured As Boolean = False

    Public ReadOnly Property isFilled() As Boolean
        Get
            Return pIsFilled
        End Get
    End Property

    Public Property Ustrd() As String
        Get
            Return pUstrd
        End Get
        Set(ByVal value As String)
            ' The text is passed through ersetzeZeichen and then replaceWithRegEx with the
            ' Max140Text pattern before it is stored.
            pUstrd = sharedFunctions.replaceWithRegEx(sharedFunctions.ersetzeZeichen(value), sharedFunctions.enTypeRegEx.Max140Text)
            SomethingFilled()
        End Set
    End Property

    Private Sub SomethingFilled()
        If Ustrd.Length > 0 Then
            pIsFilled = True
        Else
            pIsFilled = False
        End If
    End Sub

    Public Function GetXMLNode(MyDocument As XmlDocument) As XmlNode
        Try
            ' Ustrd is always written, even when empty; isFilled tells a caller whether this
            ' element has any content worth adding.
            Dim MyNode As XmlNode = MyDocument.CreateElement("RmtInf")

            Dim MyUstrd As XmlNode = MyDocument.CreateElement("Ustrd")
            MyUstrd.InnerText = Me.Ustrd
            MyNode.AppendChild(MyUstrd)

            Return MyNode
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property

    Public Function GetErrorNode(ByVal MyErrorDoc As XmlDocument) As XmlNode
        Dim tmperr As String

        Dim MyErrorNode As XmlNode
        Dim MyNode As XmlNode

        Try
            MyErrorNode = MyErrorDoc.CreateElement("RmtInf")

            tmperr = String.Empty

            MyNode = MyErrorDoc.CreateElement("Ustrd")
            MyNode.InnerText = Me.Ustrd
            MyErrorNode.AppendChild(MyNode)
            ' A 141-character text triggers this Error; the pattern check below also runs, so the
            ' Ustrd node can get Error and ErrorRegx children together.
            If Ustrd.Length > 140 Then
                Dim tmpNode As XmlNode
                tmpNode = MyErrorDoc.CreateElement("Error")
                tmpNode.InnerText = "@ERROR: Verwendungszweck ist auf 140 Zeichen beschränkt."
                MyNode.AppendChild(tmpNode)
                pErrorOccured = True
            End If

            If Not isValueOK("Ustrd", Me.Ustrd, enTypeRegEx.Max140Text, tmperr) Then
                Dim tmpNode As XmlNode
                tmpNode = MyErrorDoc.CreateElement("ErrorRegx")
                tmpNode.InnerText = "@ERROR: " & tmperr
                MyNode.AppendChild(tmpNode)
                pErrorOccured = True
            End If

            Return MyErrorNode
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

End Class

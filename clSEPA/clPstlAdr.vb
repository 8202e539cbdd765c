' Holds a postal address made of a country code and two free-text lines, and turns it into a
' PstlAdr XML element, either for output or as an annotated error report. The two address-line
' setters clean their input before storing it, and every setter recomputes isFilled so callers can
' tell whether any part was set. GetXMLNode emits only the parts that are not empty. GetErrorNode
' always writes both lines, attaches length and pattern errors beneath each one, and sets
' ErrorOccured when a check fails.
Imports System.Xml
Imports clSEPA.sharedFunctions

Public Class clPstlAdr
    ''' <summary>
    ''' True while at least one of Ctry, AdrLine1 or AdrLine2 is not empty; it is recomputed on
    ''' every property set.
    ''' </summary>
    Private pIsFilled As Boolean = False
    Private pAdrLine1 As String = String.Empty
    Private pAdrLine2 As String = String.Empty
    Private pCtry As String = String.Empty
    Private pErrorOccured As Boolean = False

    Public ReadOnly Property isFilled() As Boolean
        Get
            Return pIsFilled
        End Get
    End Property

    Public Property AdrLine1() As String
        Get
            Return pAdrLine1
        End Get
        Set(ByVal value As String)
            ' The value goes through ersetzeZeichen first and then replaceWithRegEx with the
            ' Max70Text pattern, so the stored text may differ from what was assigned.
            pAdrLine1 = sharedFunctions.replaceWithRegEx(sharedFunctions.ersetzeZeichen(value), sharedFunctions.enTypeRegEx.Max70Text)
            SomethingFilled()
        End Set
    End Property

    Public Property AdrLine2() As String
        Get
            Return pAdrLine2
        End Get
        Set(ByVal value As String)
            pAdrLine2 = sharedFunctions.replaceWithRegEx(sharedFunctions.ersetzeZeichen(value), sharedFunctions.enTypeRegEx.Max70Text)
            SomethingFilled()
        End Set
    End Property

    Public Property Ctry() As String
        Get
            Return pCtry
        End Get
        Set(ByVal value As String)
            ' Unlike the address lines, the country code is stored exactly as given, without
            ' cleaning.
            pCtry = value
            SomethingFilled()
        End Set
    End Property

    Private Sub SomethingFilled()
        ' Example: setting AdrLine1 to "X" makes isFilled True; setting it back to an empty string
        ' while Ctry and AdrLine2 are still empty makes it False again.
        If Ctry.Length > 0 Or AdrLine1.Length > 0 Or AdrLine2.Length > 0 Then
            pIsFilled = True
        Else
            pIsFilled = False
        End If
    End Sub

    Public Function GetXMLNode(MyDocument As XmlDocument) As XmlNode
        Try
            Dim MyNode As XmlNode = MyDocument.CreateElement("PstlAdr")

            Dim tmpNode As XmlNode
            ' Empty parts are left out, so an address with nothing set yields an empty PstlAdr
            ' element; Ctry comes first, then the lines in order.
            If Ctry.Length > 0 Then
                tmpNode = MyDocument.CreateElement("Ctry")
                tmpNode.InnerText = Me.Ctry
                MyNode.AppendChild(tmpNode)
            End If

            If AdrLine1.Length > 0 Then
                tmpNode = MyDocument.CreateElement("AdrLine")
                tmpNode.InnerText = Me.AdrLine1
                MyNode.AppendChild(tmpNode)
            End If

            If AdrLine2.Length > 0 Then
                tmpNode = MyDocument.CreateElement("AdrLine")
                tmpNode.InnerText = Me.AdrLine2
                MyNode.AppendChild(tmpNode)
            End If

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
            ' Ctry is not written into the error report; only the two address lines are reported
            ' and checked.
            MyErrorNode = MyErrorDoc.CreateElement("PstlAdr")

            tmperr = String.Empty

            'Adresszeile 1
            MyNode = MyErrorDoc.CreateElement("AdrLine")
            MyNode.InnerText = Me.AdrLine1
            MyErrorNode.AppendChild(MyNode)
            ' A line of 71 characters gets this Error child, which is placed inside the AdrLine
            ' element after its text.
            If AdrLine1.Length > 70 Then
                Dim tmpNode As XmlNode
                tmpNode = MyErrorDoc.CreateElement("Error")
                tmpNode.InnerText = "@ERROR: Adresszeile 1: Adresszeile ist auf 70 Zeichen beschränkt."
                MyNode.AppendChild(tmpNode)
                pErrorOccured = True
            End If

            ' The pattern check runs whatever the length check found, so one line can carry both
            ' an Error and an ErrorRegx child; the message is whatever tmperr holds after the
            ' call.
            If Not isValueOK("AdrLine1", Me.AdrLine1, enTypeRegEx.Max70Text, tmperr) Then
                Dim tmpNode As XmlNode
                tmpNode = MyErrorDoc.CreateElement("ErrorRegx")
                tmpNode.InnerText = "@ERROR: " & tmperr
                MyNode.AppendChild(tmpNode)
                pErrorOccured = True
            End If

            'Adresszeile 2
            MyNode = MyErrorDoc.CreateElement("AdrLine")
            MyNode.InnerText = Me.AdrLine2
            MyErrorNode.AppendChild(MyNode)
            If AdrLine2.Length > 70 Then
                Dim tmpNode As XmlNode
                tmpNode = MyErrorDoc.CreateElement("Error")
                tmpNode.InnerText = "@ERROR: Adresszeile 2: Adresszeile ist auf 70 Zeichen beschränkt."
                MyNode.AppendChild(tmpNode)
                pErrorOccured = True
            End If

            If Not isValueOK("AdrLine2", Me.AdrLine2, enTypeRegEx.Max70Text, tmperr) Then
                Dim tmpNode As XmlNode
                tmpNode = MyErrorDoc.CreateElement("ErrorRegx")
                tmpNode.InnerText = "@ERROR: " & tmperr
                MyNode.AppendChild(tmpNode)
                pErrorOccured = True
            End If

            Return MyErrorNode
        Catch ex As Exception
            ' On exception the error is logged and Nothing is returned, and ErrorOccured keeps
            ' whatever value the earlier steps gave it.
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

End Class

''' <summary>
''' Models a named party with an optional postal address. The name is normalized when it is
''' assigned. GetXMLNode writes Nm and appends the address node only when the address reports itself
''' as filled. GetErrorNode mirrors that output with error children and folds the address's own
''' error state into this object's flag, which is set only by that method and never cleared.
''' </summary>
Public Class clPerson
    Private pNm As String = String.Empty
    ''' <summary>
    ''' This starts as an empty address object rather than Nothing, so the isFilled checks can run
    ''' on a freshly created person.
    ''' </summary>
    Private pPstlAdr As New clPstlAdr
    Private Kind As sharedFunctions.enKind
    Private pErrorOccured As Boolean = False
    Property Nm() As String
        Get
            Return pNm
        End Get
        Set(ByVal value As String)
            ' Character replacement runs first, then the Max70Text regex replacement. Only the
            ' processed value is stored, so the getter and both node builders never see the raw
            ' input.
            pNm = sharedFunctions.replaceWithRegEx(sharedFunctions.ersetzeZeichen(value), sharedFunctions.enTypeRegEx.Max70Text)
        End Set
    End Property
    Property Pstladr() As clPstlAdr
        Get
            Return pPstlAdr
        End Get
        Set(ByVal value As clPstlAdr)
            pPstlAdr = value
        End Set
    End Property

    Sub New(ByVal xKind As sharedFunctions.enKind)
        Kind = xKind
    End Sub

    Public Function GetXMLNode(ByVal MyDocument As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim MyNode As Xml.XmlNode
            Dim ReturnNode As Xml.XmlNode
            ReturnNode = MyDocument.CreateElement(Kind.ToString)
            MyNode = MyDocument.CreateElement("Nm")
            MyNode.InnerText = Me.Nm
            ReturnNode.AppendChild(MyNode)
            If Pstladr.isFilled Then
                ReturnNode.AppendChild(Pstladr.GetXMLNode(MyDocument))
            End If
            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
    Public ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property
    Public Function GetErrorNode(ByVal MyErrorDoc As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim ReturnNode As Xml.XmlNode
            Dim errMsg As String
            Dim errNode As Xml.XmlNode
            ReturnNode = MyErrorDoc.CreateElement(Kind.ToString)
            errMsg = String.Empty
            Dim myElement As Xml.XmlNode
            myElement = MyErrorDoc.CreateElement("Nm")
            myElement.InnerText = Me.Nm
            ReturnNode.AppendChild(myElement)
            ' This checks the already normalized name, and more than 70 characters adds an Error
            ' child.
            If Me.Nm.Length > 70 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Der Name ist auf 70 Zeichen beschränkt."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If

            If Not sharedFunctions.isValueOK("Nm", Me.Nm, sharedFunctions.enTypeRegEx.Max70Text, errMsg) Then
                errNode = MyErrorDoc.CreateElement("ErrorRegx")
                errNode.InnerText = "@ERROR: " & errMsg
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' An unfilled address is skipped entirely, so its errors are neither reported nor
            ' counted toward this object's flag.
            If Pstladr.isFilled Then
                ReturnNode.AppendChild(Pstladr.GetErrorNode(MyErrorDoc))
                ' This must follow the GetErrorNode call above, because the address's flag is set
                ' by that call.
                If Pstladr.ErrorOccured Then pErrorOccured = True
            End If
            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
End Class

''' <summary>
''' Mandate reference and signature date. Both default to empty strings, so an unset mandate gives
''' empty elements here and errors in GetErrorNode.
''' </summary>
Public Class clMndtRltdInf
    ''' <summary>
    ''' Both fields default to empty strings, so the Length checks in GetErrorNode never see Nothing
    ''' unless a caller assigns it.
    ''' </summary>
    Private pMndtId As String = String.Empty
    Private pDtOfSgntr As String = String.Empty
    Property MndtId() As String
        Get
            Return pMndtId
        End Get
        Set(ByVal Value As String)
            pMndtId = Value
        End Set
    End Property
    Property DtOfSgntr() As String
        Get
            Return pDtOfSgntr
        End Get
        Set(ByVal Value As String)
            pDtOfSgntr = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes both values as given, with no format or length checks. An exception is logged and
    ''' Nothing is returned.
    ''' </summary>
    Function GetXMLNode(ByVal MyDocument As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim ReturnNode As Xml.XmlNode
            Dim myNode As Xml.XmlNode
            ' Writes MndtId first and then DtOfSgntr, matching the order used in GetErrorNode.
            ReturnNode = MyDocument.CreateElement("MndtRltdInf")
            myNode = MyDocument.CreateElement("MndtId")
            myNode.InnerText = Me.MndtId
            ReturnNode.AppendChild(myNode)
            myNode = MyDocument.CreateElement("DtOfSgntr")
            myNode.InnerText = Me.DtOfSgntr
            ReturnNode.AppendChild(myNode)
            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Becomes True the first time a check in GetErrorNode fails and stays True for the life of the
    ''' object.
    ''' </summary>
    Private pErrorOccured As Boolean = False
    ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property
    ''' <summary>
    ''' Each check appends its own error child. The flag set here is never cleared by this class.
    ''' </summary>
    Function GetErrorNode(ByVal MyErrorDoc As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim ReturnNode As Xml.XmlNode
            Dim errMsg As String
            Dim errNode As Xml.XmlNode
            ' Each value element gets its text first. Any Error or ErrorRegx children are appended
            ' after that text, in the order the checks run.
            ReturnNode = MyErrorDoc.CreateElement("MndtRltdInf")
            errMsg = String.Empty
            Dim myElement As Xml.XmlNode
            myElement = MyErrorDoc.CreateElement("MndtId")
            myElement.InnerText = Me.MndtId
            ReturnNode.AppendChild(myElement)
            ' An empty reference gets this error and is still passed to the regex check, so it can
            ' carry two children.
            If Me.MndtId.Length = 0 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Mandatsreferenznummer darf nicht leer sein."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' A 36-character reference fails here, while one of exactly 35 characters passes.
            If Me.MndtId.Length > 35 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: die Mandatsreferenznummer ist auf 35 Zeichen beschränkt."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            If Not sharedFunctions.isValueOK("MndtId", Me.MndtId, sharedFunctions.enTypeRegEx.RestrictedIdentificationSEPA2, errMsg) Then
                errNode = MyErrorDoc.CreateElement("ErrorRegx")
                errNode.InnerText = "@ERROR: " & errMsg
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If

            myElement = MyErrorDoc.CreateElement("DtOfSgntr")
            myElement.InnerText = Me.DtOfSgntr
            ReturnNode.AppendChild(myElement)
            ' An empty date is reported twice: once here and again by the Else branch below. With
            ' the regex check, one empty date can collect three children.
            If Me.DtOfSgntr.Length = 0 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Das Mandat muss ein gültiges Startdatum enthalten."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' A value that is not a real date in the form yyyy-MM-dd gets an error here.
            If Me.DtOfSgntr.Length > 0 Then
                'Prüfen, ob das Datum in der Zukunft liegt!
                Dim ckDate As Date
                ' InvariantCulture and the exact format make the result independent of the
                ' machine's regional settings. The parsed ckDate is used only by the future-date
                ' comparison below.
                If Not Date.TryParseExact(Me.DtOfSgntr, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, ckDate) Then
                    errNode = MyErrorDoc.CreateElement("Error")
                    errNode.InnerText = "@ERROR: Das Mandat muss ein gültiges Startdatum enthalten."
                    myElement.AppendChild(errNode)
                    pErrorOccured = True
                ElseIf ckDate > Now.Date Then
                    ' Compares only against today's date, so a signature dated today passes.
                    errNode = MyErrorDoc.CreateElement("Error")
                    ' Now.Date is the local date. A signature date counts as future only once it
                    ' is later than the local calendar day.
                    errNode.InnerText = "@ERROR: Das Startdatum des Mandats darf nicht in der Zukunft liegen."
                    myElement.AppendChild(errNode)
                    pErrorOccured = True
                End If
            Else
                ' Reached only when DtOfSgntr is empty, the same condition tested above, so it
                ' adds a second Error for the same cause.
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Das Startdatum des Mandats muss gesetzt sein."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' Runs whether or not the parse succeeded. An unparsable date can therefore carry both
            ' a parse Error and an ErrorRegx child.
            If Not sharedFunctions.isValueOK("DtOfSgntr", Me.DtOfSgntr, sharedFunctions.enTypeRegEx.ISODate, errMsg) Then
                errNode = MyErrorDoc.CreateElement("ErrorRegx")
                errNode.InnerText = "@ERROR: " & errMsg
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If

            ' Returns the tree whether or not errors were found. ErrorOccured tells the caller
            ' whether any check failed.
            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
End Class

''' <summary>
''' Group header. MsgId and CreDtTm are fixed in the constructor, so the timestamp records when the
''' object was built, not when it is serialized.
''' </summary>
Public Class clGrpHdr
    ''' <summary>
    ''' Set only through the MsgId property, which both constructors call with the result of
    ''' getNewID. Unlike the name field, it has no empty-string default.
    ''' </summary>
    Private pMsgId As String
    Private pCreDtTm As String
    ''' <summary>
    ''' Defaults to 0 until a caller assigns the transaction count. The header does not count its
    ''' own transactions.
    ''' </summary>
    Private pNbOfTxs As Integer
    ''' <summary>
    ''' Defaults to 0, which GetErrorNode reports as an error until a positive total is assigned.
    ''' </summary>
    Private pCtrlSum As Decimal
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so the Length checks in GetErrorNode work on
    ''' a header whose name was never set.
    ''' </summary>
    Private pInitgPtyNm As String = String.Empty
    ''' <summary>
    ''' Becomes True the first time any check in GetErrorNode fails. No code in this class sets it
    ''' back to False.
    ''' </summary>
    Private pErrorOccured As Boolean = False

    Property MsgId() As String
        Get
            Return pMsgId
        End Get
        Set(ByVal value As String)
            pMsgId = value
        End Set
    End Property
    ReadOnly Property CreDtTm() As String
        Get
            Return pCreDtTm
        End Get
    End Property
    Property NbOfTxs() As Integer
        Get
            Return pNbOfTxs
        End Get
        Set(ByVal value As Integer)
            pNbOfTxs = value
        End Set
    End Property
    Property CtrlSum() As Decimal
        Get
            Return pCtrlSum
        End Get
        Set(ByVal value As Decimal)
            pCtrlSum = value
        End Set
    End Property
    Property InitgPtyNm() As String
        Get
            Return pInitgPtyNm
        End Get
        Set(ByVal xValue As String)
            ' The stored name has already passed ersetzeZeichen and the Max70Text replacement.
            ' Reading it back can therefore differ from the value that was assigned.
            pInitgPtyNm = sharedFunctions.replaceWithRegEx(sharedFunctions.ersetzeZeichen(xValue), sharedFunctions.enTypeRegEx.Max70Text)
        End Set
    End Property

    Sub New()
        ' Assigned through the property setter, which stores the value unchanged. A later
        ' assignment to MsgId replaces the generated ID.
        MsgId = sharedFunctions.getNewID(sharedFunctions.enIdKind.MID)
        ' Builds yyyy-MM-ddTHH:mm:ssZ from one reading of the UTC clock, so month 5 and hour 9
        ' become "05" and "09".
        pCreDtTm = Date.UtcNow.ToString("yyyy-MM-dd'T'HH:mm:ss'Z'", Globalization.CultureInfo.InvariantCulture)
    End Sub

    Sub New(ByVal FirmID As Integer)
        ' Same as the parameterless constructor, except that FirmID is passed on to getNewID for
        ' the message ID.
        MsgId = sharedFunctions.getNewID(sharedFunctions.enIdKind.MID, FirmID)
        pCreDtTm = Date.UtcNow.ToString("yyyy-MM-dd'T'HH:mm:ss'Z'", Globalization.CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Builds GrpHdr with its children in a fixed order: MsgId, CreDtTm, NbOfTxs, CtrlSum, then Nm
    ''' inside InitgPty. Every value is written exactly as stored, so NbOfTxs and CtrlSum must be
    ''' set before this is called. It runs none of the GetErrorNode checks.
    ''' </summary>
    Public Function GetXMLNode(ByVal MyDocument As Xml.XmlDocument) As Xml.XmlNode
        Try
            Dim MyNode As Xml.XmlNode
            Dim MyElement As Xml.XmlNode
            Dim ReturnNode As Xml.XmlNode
            ReturnNode = MyDocument.CreateElement("GrpHdr")
            MyNode = MyDocument.CreateElement("MsgId")
            MyNode.InnerText = Me.MsgId
            ReturnNode.AppendChild(MyNode)
            MyNode = MyDocument.CreateElement("CreDtTm")
            MyNode.InnerText = Me.CreDtTm
            ReturnNode.AppendChild(MyNode)
            MyNode = MyDocument.CreateElement("NbOfTxs")
            ' CStr writes the integer as plain digits, so the default count is written as "0".
            MyNode.InnerText = CStr(Me.NbOfTxs)
            ReturnNode.AppendChild(MyNode)
            MyNode = MyDocument.CreateElement("CtrlSum")
            ' "#0.00" gives two decimals with the current culture's separator and no digit
            ' grouping. Under a comma culture, 1234.5 becomes "1234,50" and then "1234.50" after
            ' the replace.
            MyNode.InnerText = Format(Me.CtrlSum, "#0.00").Replace(",", ".")
            ReturnNode.AppendChild(MyNode)
            MyElement = MyDocument.CreateElement("InitgPty")
            ReturnNode.AppendChild(MyElement)
            MyNode = MyDocument.CreateElement("Nm")
            MyNode.InnerText = Me.InitgPtyNm
            MyElement.AppendChild(MyNode)
            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only GetErrorNode sets this, and it is never reset, so it stays True across later calls.
    ''' </summary>
    ReadOnly Property ErrorOccured() As Boolean
        Get
            Return pErrorOccured
        End Get
    End Property
    ''' <summary>
    ''' InitgPtyNm starts empty, so a name that was never set is reported as missing.
    ''' </summary>
    Function GetErrorNode(ByVal MyErrorDoc As Xml.XmlDocument) As Xml.XmlNode
        Try

            Dim ReturnNode As Xml.XmlNode
            Dim errMsg As String
            Dim errNode As Xml.XmlNode
            Dim MyNode As Xml.XmlNode
            ' Mirrors the element layout of GetXMLNode, but each value element can receive Error
            ' or ErrorRegx children appended after its text.
            ReturnNode = MyErrorDoc.CreateElement("GrpHdr")
            ' The same errMsg variable is passed to every isValueOK call. Each ErrorRegx text is
            ' "@ERROR: " followed by whatever errMsg holds after that particular call.
            errMsg = String.Empty

            Dim myElement As Xml.XmlNode
            myElement = MyErrorDoc.CreateElement("MsgId")
            myElement.InnerText = Me.MsgId
            ReturnNode.AppendChild(myElement)
            ' The empty and over-length checks exclude each other, but the regex check below still
            ' runs. An empty MsgId can therefore carry both an Error and an ErrorRegx child.
            If Me.MsgId.Length = 0 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Die MID muss gefüllt sein."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' A 36-character ID fails here, while one of exactly 35 characters passes.
            If Me.MsgId.Length > 35 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Die MID ist auf 35 Zeichen beschränkt."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If

            If Not sharedFunctions.isValueOK("MsgId", Me.MsgId, sharedFunctions.enTypeRegEx.RestrictedIdentificationSEPA1, errMsg) Then
                errNode = MyErrorDoc.CreateElement("ErrorRegx")
                errNode.InnerText = "@ERROR: " & errMsg
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If

            myElement = MyErrorDoc.CreateElement("CreDtTm")
            myElement.InnerText = Me.CreDtTm
            ReturnNode.AppendChild(myElement)
            ' CreDtTm is read-only and fixed when the object is constructed. A failure reported
            ' here cannot be corrected on this object; only a new header gets a new timestamp.
            If Not sharedFunctions.isValueOK("CreDtTm", Me.CreDtTm, sharedFunctions.enTypeRegEx.ISODateTime, errMsg) Then
                errNode = MyErrorDoc.CreateElement("ErrorRegx")
                errNode.InnerText = "@ERROR: " & errMsg
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If

            myElement = MyErrorDoc.CreateElement("NbOfTxs")
            myElement.InnerText = CStr(Me.NbOfTxs)
            ReturnNode.AppendChild(myElement)
            If Me.NbOfTxs.ToString.Length > 15 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Es sind zu viele Einzelbuchungen in dieser Nachricht enthalten."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' The default count of 0 has no dedicated error of its own. The text "0" is checked
            ' only by this regex test.
            If Not sharedFunctions.isValueOK("NbOfTxs", CStr(Me.NbOfTxs), sharedFunctions.enTypeRegEx.Max15NumericText, errMsg) Then
                errNode = MyErrorDoc.CreateElement("ErrorRegx")
                errNode.InnerText = "@ERROR: " & errMsg
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If


            myElement = MyErrorDoc.CreateElement("CtrlSum")
            ' Uses the same formatting as GetXMLNode, so the amount shown in the error tree
            ' matches the output file, for example "1234.50".
            myElement.InnerText = Format(Me.CtrlSum, "#0.00").Replace(",", ".")
            ReturnNode.AppendChild(myElement)
            ' Zero and negative control sums are flagged, but the amount is still written into the
            ' element.
            If Me.CtrlSum <= 0 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Betrag darf nicht 0 oder kleiner 0 sein!"
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            If Format(Me.CtrlSum, "#0.00").Replace(",", ".").IndexOf(",") > 0 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Komma im Betrag nicht erlaubt!"
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            ' The InitgPty wrapper never receives error children itself. All name errors are
            ' attached to the inner Nm element.
            MyNode = MyErrorDoc.CreateElement("InitgPty")
            ReturnNode.AppendChild(MyNode)
            myElement = MyErrorDoc.CreateElement("Nm")
            myElement.InnerText = Me.InitgPtyNm
            MyNode.AppendChild(myElement)
            ' The setter has already applied ersetzeZeichen and the Max70Text replacement. These
            ' checks therefore see the stored, altered name, not the caller's raw input.
            If Me.InitgPtyNm.Length = 0 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Der Name des Auftraggebers muss gefüllt sein."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            If Me.InitgPtyNm.Length > 70 Then
                errNode = MyErrorDoc.CreateElement("Error")
                errNode.InnerText = "@ERROR: Der Name des Auftragsgebers ist auf 70 Zeichen beschränkt."
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If
            If Not sharedFunctions.isValueOK("Nm", Me.InitgPtyNm, sharedFunctions.enTypeRegEx.Max70Text, errMsg) Then
                errNode = MyErrorDoc.CreateElement("ErrorRegx")
                errNode.InnerText = "@ERROR: " & errMsg
                myElement.AppendChild(errNode)
                pErrorOccured = True
            End If

            ' The whole tree is returned even when checks fail. Callers must read ErrorOccured, or
            ' scan for Error and ErrorRegx children, to detect problems.
            Return ReturnNode
        Catch ex As Exception
            sharedFunctions.WriteErrLog(ex, "", "\error", "errorlog.txt", False)
            Return Nothing
        End Try
    End Function
End Class

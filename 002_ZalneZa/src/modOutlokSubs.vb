' Gives an Outlook add-in shared helpers that work through the Outlook object model and the
' Redemption (RDO) library: reading and writing named and user properties on mail items,
' categories, accounts, folder paths, a contact search, and switching between online and offline
' modes. InitRDOs must run first, because it fills the module-level gobjRDO session, the MAPIUtils
' object and the cached outbox that most other routines read. GetAccounts and GetCatListFromReg
' fill the shared account and category lists, and GetCurrModeFromMail, GetMailAccount and
' GetMailSender read those lists later. Most routines catch their own errors, log them through
' WriteLOG and return an empty or False result instead of throwing. GoOffline records the prior
' connection state in OlWasOnline so that GoOnline can restore it.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core

Module modOutlokSubs

#Region "Declarations..."

    ''' <summary>
    ''' Holds one category entry: a name, a color index and an RGB value.
    ''' </summary>
    Public Structure sCatList2007
        Dim strName As String
        Dim ColorIndex As Long
        Dim ColorRGB As Long
    End Structure

    ' Mail accounts property
    Public arrAccounts() As String
    ''' <summary>
    ''' Holds the number of entries in arrAccounts. GetAccounts fills that array from index 1 upward
    ''' and leaves element 0 empty, so loops run from 1 to cntAccounts.
    ''' </summary>
    Public cntAccounts As Integer

    ' Listarray of categories
    Public arrCatList() As String
    ''' <summary>
    ''' Array of sCatList2007 category entries, declared next to arrCatList, which GetCatListFromReg
    ''' fills from index 1 for Outlook versions below 12.
    ''' </summary>
    Public arrCatList2007() As sCatList2007
    ''' <summary>
    ''' Holds the category count from the most recent GetCatListFromReg call: the number of
    ''' arrCatList entries below version 12, otherwise the number of entries in dctCategories.
    ''' </summary>
    Public cntCatList As Long

    ' RDO für Exchange-Kontakte...
    Private WithEvents ContactTmpSearch As Redemption.RDOSearchFolder

    ''' <summary>
    ''' The raw MAPI session object that InitRDOs copies from gobjRDO once the session is attached
    ''' or logged on.
    ''' </summary>
    Public gobjRDOMAPIObject As Object
    ''' <summary>
    ''' The shared RDO session created by InitRDOs. IsIMAP, GetMailSender, FindContact, IsOutbox and
    ''' the category routines use it directly and do not check it for Nothing.
    ''' </summary>
    Public gobjRDO As Redemption.RDOSession = Nothing
    Public gobjRDOUtils As Redemption.MAPIUtils = Nothing
    ''' <summary>
    ''' Set at the start of the InitRDOs setup step, before the session exists, so that repeated
    ''' calls return at once; only ResetRDOs clears it.
    ''' </summary>
    Public RDOsInited As Boolean = False
    ''' <summary>
    ''' True only when InitRDOs had to call Logon itself because Outlook's own MAPI session could
    ''' not be attached.
    ''' </summary>
    Public RDOsLoggedOn As Boolean = False
    ''' <summary>
    ''' The default outbox of the RDO session. InitRDOs caches it, and IsOutbox compares the current
    ''' folder against it as a second test.
    ''' </summary>
    Public gobjRDOOutbox As Redemption.RDOFolder2 = Nothing
    ''' <summary>
    ''' The name of the first account in account order, recorded by GetAccounts before sorting.
    ''' GetMailAccount falls back to it for mails that have no account.
    ''' </summary>
    Public gstrDefAccount As String = ""
    ''' <summary>
    ''' Categories keyed by display name and kept sorted by key. GetCatListFromReg fills it only for
    ''' Outlook version 12 and later.
    ''' </summary>
    Public dctCategories As New SortedDictionary(Of String, Redemption.RDOCategory)
    ''' <summary>
    ''' Cleared by InitRDOs when no Outlook install is found in the registry or the RDO session
    ''' cannot be created.
    ''' </summary>
    Public OutlookInstalled As Boolean = True

#End Region

#Region "'MARK-AS-X' X-Headers..."

    ''' <summary>
    ''' Writes xhdrValue into a named string property called xhdrName and saves the item at once. It
    ''' returns False and logs the message when the property cannot be set or the save fails.
    ''' </summary>
    Public Function SetXHeader(ByRef mailItem As Outlook.MailItem, xhdrName As String, xhdrValue As String) As Boolean

        Try
            ' All three X-header helpers build the property name from the same fixed namespace
            ' prefix plus the header name, so GetXHeader and RemoveXHeader read back exactly what
            ' this writes.
            mailItem.PropertyAccessor.SetProperty("http://schemas.microsoft.com/mapi/string/{00020386-0000-0000-C000-000000000046}/" + xhdrName, xhdrValue)
            ' The save happens here, so each call writes the whole item; unlike this,
            ' RemoveXHeader does not save.
            mailItem.Save()
            SetXHeader = True
        Catch ex As Exception
            WriteLOG("! SetXHeader: " & ex.Message, False, 0)
            SetXHeader = False
        End Try

    End Function

    ''' <summary>
    ''' Returns the header's value, or an empty string when the property does not exist or cannot be
    ''' read. A missing header therefore looks the same as an empty one.
    ''' </summary>
    Public Function GetXHeader(ByRef mailItem As Outlook.MailItem, xhdrName As String) As String

        Dim objReturn As Object

        Try
            ' GetProperty returns an Object; assigning it to the String result converts it, and
            ' the Catch also covers a failed conversion.
            objReturn = mailItem.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/string/{00020386-0000-0000-C000-000000000046}/" + xhdrName)
            GetXHeader = objReturn
        Catch ex As Exception
            GetXHeader = ""
        End Try

    End Function

    ''' <summary>
    ''' Deletes the named property without saving the item, so the caller must save for the change
    ''' to persist.
    ''' </summary>
    Public Sub RemoveXHeader(ByRef mailItem As Outlook.MailItem, xhdrName As String)

        Try
            mailItem.PropertyAccessor.DeleteProperty("http://schemas.microsoft.com/mapi/string/{00020386-0000-0000-C000-000000000046}/" + xhdrName)
        Catch ex As Exception
            WriteLOG("! RemoveXHeader: " & ex.Message, False, 0)
        End Try

    End Sub


#End Region

#Region "Common subs..."

    ''' <summary>
    ''' Removes the given RDO mail from the active explorer's selection, but only when more than one
    ''' item is selected, so a single selected mail stays selected.
    ''' </summary>
    Public Sub DeselectMailInExplorer(ByRef objRDOCurrMail As Redemption.RDOMail)

        Dim objExpl As Outlook.Explorer
        Dim objSel As Object = Nothing

        Try
            ' Ebenfalls Alle selektierten Mails ent-markieren...
            objExpl = gobjOutlook.ActiveExplorer
            ' With exactly one item selected nothing is removed. This keeps the explorer from
            ' being left with an empty selection.
            If objExpl.Selection.Count = 1 Then Exit Sub
            ' Items are matched by EntryID, because the selection holds Outlook objects while the
            ' argument is an RDO object. The loop stops after the first match.
            For Each objSel In objExpl.Selection
                If objSel.EntryID = objRDOCurrMail.EntryID Then
                    objExpl.RemoveFromSelection(objSel)
                    Exit For
                End If
            Next
            objExpl = Nothing
        Catch ex As Exception
            WriteLOG("! DeselectMailInExplorer: " & ex.Message, False, 0)
        Finally
            objSel = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Decides whether a mail counts as sent ("SM") or received ("RM"). It tries the tests in order
    ''' (parent folder is Sent Items, parent is the Inbox, a marker header is present, the sender
    ''' matches one of the user's accounts) and stops testing once one of them decides. An "SM"
    ''' result is then checked against the recipients and turns into "RM" when a recipient matches
    ''' an account, even for mail stored in Sent Items. If no test decides, the result is "RM".
    ''' </summary>
    Public Function GetCurrModeFromMail(ByRef objMail As Redemption.RDOMail) As String

        Dim strReturn As String = ""

        Dim strSMTPAddr As String
        Dim strSendName As String
        Dim strSendEMail As String

        Dim i As Integer
        Dim objParentFld As Redemption.RDOFolder2 = Nothing
        Dim objSentFld As Redemption.RDOFolder2
        Dim objInboxFld As Redemption.RDOFolder2

        ' Zunaechst in SentMail und in Outbox abfragen...
        Try
            ' The parent folder's EntryID is compared with the default Sent Items folder of the
            ' same store, so a mail in another store's Sent Items also matches.
            objParentFld = objMail.Parent
            objSentFld = objParentFld.Store.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderSentMail)
            If objSentFld.EntryID = objParentFld.EntryID Then
                strReturn = "SM"
            End If
        Catch ex As Exception

        End Try

        ' Runs only if the Sent Items test did not decide. A mail in the Inbox is marked "RM" and
        ' so skips the sender test below.
        If strReturn = "" Then
            Try
                objParentFld = objMail.Parent
                objInboxFld = objParentFld.Store.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderInbox)
                If objInboxFld.EntryID = objParentFld.EntryID Then
                    strReturn = "RM"
                End If
            Catch ex As Exception

            End Try
        End If

        ' Nun ueber Marker-X-Header versuchen...
        If strReturn = "" Then
            Try
                ' A non-empty value in this marker header classes the mail as sent. An error (for
                ' example, a missing property) just leaves the decision to the sender test.
                If Not String.IsNullOrEmpty(CStr(CObj(objMail).PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/string/{00020386-0000-0000-C000-000000000046}/X-AutoFiler-Version"))) Then
                    strReturn = "SM"
                End If
            Catch ex As Exception

            End Try
        End If

        ' Nun ueber den Absendernamen versuchen...
        If strReturn = "" Then
            Try
                Dim objRDOSess As Redemption.RDOSession = Nothing
                ' Called with a Nothing session, so GetAccounts opens and closes a temporary
                ' session and refreshes the shared arrAccounts list on every call that reaches
                ' this point.
                If GetAccounts(objRDOSess) Then

                    Try
                        strSendName = If(objMail.SenderName.ToLower, "")
                    Catch ex As Exception
                        strSendName = ""
                    End Try

                    Try
                        strSMTPAddr = If(objMail.Sender.SMTPAddress.ToLower, "")
                    Catch ex As Exception
                        strSMTPAddr = ""
                    End Try

                    Try
                        strSendEMail = If(objMail.SenderEmailAddress.ToLower, "")
                    Catch ex As Exception
                        strSendEMail = ""
                    End Try

                    If DoProto Then WriteLOG("GCMFM: Checking " & strSendName & "|" & strSMTPAddr & "|" & strSendEMail, False, 0)

                    If strSendName Is Nothing And strSMTPAddr Is Nothing And strSendEMail Is Nothing Then
                        strReturn = "SM"
                    Else
                        ' Each account string has the form "name|user [smtp]" or similar, built by
                        ' GetAccounts. A sender matches when the account string contains the
                        ' sender name and also contains either the sender's SMTP address or its
                        ' e-mail address, all compared in lower case.
                        For i = 1 To cntAccounts
                            If DoProto Then WriteLOG("GCMFM: Account #" & i.ToString & ": " & arrAccounts(i).ToLower, False, 0)
                            If arrAccounts(i).ToLower.Contains(strSendName) And (arrAccounts(i).ToLower.Contains(strSMTPAddr) Or arrAccounts(i).ToLower.Contains(strSendEMail)) Then
                                strReturn = "SM"
                                Exit For
                            End If
                        Next
                    End If
                Else
                    WriteLOG("! GCMFM: GetAccounts() failed...", False, 0)
                End If
            Catch ex As Exception
                WriteLOG("! GCMFM: " & ex.Message, False, 0)
            End Try
        End If

        If DoProto Then WriteLOG("GCMFM: " & strReturn, False, 0)

        ' Ueber To-/CC-/BCC-Namen versuchen...
        If strReturn = "SM" Then

            ' For each recipient, the same name-and-address containment test used for the sender
            ' is run against every account. The first match returns "RM" at once, so a mail the
            ' user sent to one of their own accounts counts as received.
            Dim strToCCBCCName, strToCCBCCSMTP, strToCCBCCEMail As String
            Try
                strToCCBCCSMTP = "" : strToCCBCCName = "" : strToCCBCCEMail = ""
                Try
                    ' Samples: https://msdn.microsoft.com/de-de/library/microsoft.office.interop.outlook.recipients.aspx?f=255&MSPPError=-2147217396
                    For Each objRec As Redemption.RDORecipient In objMail.Recipients
                        ' Each of the three recipient fields is updated only when the recipient
                        ' supplies a non-empty value; otherwise the value from an earlier
                        ' recipient stays in place.
                        If Not String.IsNullOrEmpty(objRec.SMTPAddress) Then
                            Try
                                strToCCBCCSMTP = If(objRec.SMTPAddress.ToLower, "")
                            Catch ex As Exception
                                strToCCBCCSMTP = ""
                            End Try
                        End If
                        If Not String.IsNullOrEmpty(objRec.Name) Then
                            Try
                                strToCCBCCName = If(objRec.Name.ToLower, "")
                            Catch ex As Exception
                                strToCCBCCName = ""
                            End Try
                        End If
                        If Not String.IsNullOrEmpty(objRec.Address) Then
                            Try
                                strToCCBCCEMail = If(objRec.Address.ToLower, "")
                            Catch ex As Exception
                                strToCCBCCEMail = ""
                            End Try
                        End If

                        For i = 1 To cntAccounts
                            If arrAccounts(i).ToLower.Contains(strToCCBCCName) And (arrAccounts(i).ToLower.Contains(strToCCBCCSMTP) Or arrAccounts(i).ToLower.Contains(strToCCBCCEMail)) Then Return "RM"
                        Next
                    Next
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try

        End If

        objParentFld = Nothing
        objSentFld = Nothing
        objInboxFld = Nothing

        ' An empty result means no test decided, and that case is reported as received.
        Return IIf(strReturn = "", "RM", strReturn)

    End Function

    ''' <summary>
    ''' Sets a text user property to PropValue, creating the property if it does not exist. The item
    ''' is not saved here, so the caller must save it.
    ''' </summary>
    Public Sub WriteUserProperty(ByRef objMail As Outlook.MailItem, PropName As String, PropValue As String)

        Dim blnFound As Boolean = False
        Dim objUserProp As Outlook.UserProperty = Nothing

        Try
            With objMail
                ' Searches by exact, case-sensitive name. After Exit For, objUserProp still holds
                ' the matching property and is reused below.
                For Each objUserProp In .UserProperties
                    If objUserProp.Name = PropName Then
                        blnFound = True
                        Exit For
                    End If
                Next
                If blnFound Then
                    objUserProp.Value = PropValue
                Else
                    ' The third argument keeps the new property out of the folder's field list.
                    objUserProp = .UserProperties.Add(PropName, Outlook.OlUserPropertyType.olText, False)
                    objUserProp.Value = PropValue
                End If
            End With
        Catch ex As Exception
            WriteLOG("! WriteUserProperty: " & ex.Message, False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Appends PropValue to an existing text user property on a new line, or creates the property
    ''' holding just PropValue. For example, a stored value "a" plus "b" gives "a" CRLF "b". The
    ''' item is not saved here.
    ''' </summary>
    Public Sub AddToUserProperty(ByRef objMail As Outlook.MailItem, PropName As String, PropValue As String)

        Dim blnFound As Boolean = False
        Dim objUserProp As Outlook.UserProperty = Nothing

        Try
            With objMail
                For Each objUserProp In .UserProperties
                    If objUserProp.Name = PropName Then
                        blnFound = True
                        Exit For
                    End If
                Next
                If blnFound Then
                    ' The existing value is joined with CRLF, which is the separator that
                    ' RemoveFromUserProperty splits on.
                    objUserProp.Value = objUserProp.Value & vbCrLf & PropValue
                Else
                    objUserProp = .UserProperties.Add(PropName, Outlook.OlUserPropertyType.olText, False)
                    objUserProp.Value = PropValue
                End If
            End With
        Catch ex As Exception
            WriteLOG("! AddToUserProperty: " & ex.Message, False, 0)
        End Try

    End Sub


    ''' <summary>
    ''' Removes one line from a multi-line user property built by AddToUserProperty: the first line
    ''' that starts with PropValue, ignoring case. Example: stored "Tag1:x" CRLF "Tag2:y" with
    ''' PropValue "tag2" leaves "Tag1:x". The item is not saved.
    ''' </summary>
    Public Sub RemoveFromUserProperty(ByRef objmail As Outlook.MailItem, PropName As String, PropValue As String)

        Dim i As Integer
        Dim blnFound As Boolean = False
        Dim objUserProp As Outlook.UserProperty = Nothing
        Dim arrValues As New ArrayList

        Try
            With objmail
                For Each objUserProp In .UserProperties
                    If objUserProp.Name = PropName Then
                        blnFound = True
                        Exit For
                    End If
                Next
                If blnFound Then
                    ' Splitting on CRLF undoes the joining done in AddToUserProperty, giving one
                    ' list element per appended value.
                    arrValues.AddRange(Split(objUserProp.Value, vbCrLf))
                    For i = 0 To arrValues.Count - 1
                        ' This is a prefix match, so PropValue only needs to match the start of a
                        ' line. Only the first matching line is removed, because the loop exits
                        ' right after rewriting the value.
                        If arrValues(i).ToString.ToLower.StartsWith(PropValue.ToLower) Then
                            arrValues.RemoveAt(i)
                            objUserProp.Value = Join(arrValues.ToArray, vbCrLf)
                            Exit For
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            WriteLOG("! RemoveFromUserProperty: " & ex.Message, False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the text of the first user property named PropName. It returns an empty string when
    ''' the property is missing, the lookup fails, or the value cannot be read.
    ''' </summary>
    Public Function ReadUserProperty(ByRef objMail As Outlook.MailItem, PropName As String) As String

        Dim objUserProp As Outlook.UserProperty

        Try
            With objMail
                For Each objUserProp In .UserProperties
                    If objUserProp.Name = PropName Then
                        Return objUserProp.Value.ToString
                    End If
                Next
            End With
            Return ""
        Catch ex As Exception
            WriteLOG("! ReadUserProperty: " & ex.Message, False, 0)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Deletes the first user property whose name equals PropName exactly. If no property has that
    ''' name, nothing changes.
    ''' </summary>
    Public Sub DeleteUserProperty(ByRef objMail As Outlook.MailItem, PropName As String)

        Dim objUserProp As Outlook.UserProperty

        Try
            With objMail
                For Each objUserProp In .UserProperties
                    If objUserProp.Name = PropName Then
                        objUserProp.Delete()
                        Exit For
                    End If
                Next
            End With
        Catch ex As Exception
            WriteLOG("! DeleteUserProperty: " & ex.Message, False, 0)
        End Try

    End Sub


    ''' <summary>
    ''' Deletes every user property whose name starts with any of the semicolon-separated prefixes
    ''' in strProps. An empty entry, as from a trailing semicolon, is a prefix of every name and so
    ''' removes all user properties.
    ''' </summary>
    Public Sub RemoveUserProps(ByRef objMail As Outlook.MailItem, strProps As String)

        Dim strProp As String
        Dim objProp As Outlook.UserProperty
        Dim blnRestart As Boolean = True
        Dim blnFound As Boolean = False

        On Error Resume Next

        Dim arrProps As Object = Split(strProps, ";")

        ' Zunaechst die "echten" Prop loeschen...
        Do While blnRestart
            ' After each deletion the scan starts again from the first prefix, because deleting
            ' changes the collection being enumerated. The loop ends after a full pass that
            ' deletes nothing.
            blnRestart = False
            blnFound = False
            For Each strProp In arrProps
                ' Each prefix is matched case-sensitively against every user property name.
                For Each objProp In objMail.UserProperties
                    If objProp.Name.StartsWith(strProp) Then
                        Err.Clear()
                        objProp.Delete()
                        ' A property that can't be deleted is passed over, so the loop still ends.
                        If Err.Number = 0 Then
                            blnFound = True
                            blnRestart = True
                            Exit For
                        End If
                    End If
                Next
                If blnFound Then Exit For
            Next
        Loop
        ' Den Tag ebenfalls entfernen, sonst werden unsere (nicht gesetzten) User-Props im Dlg wieder angezeigt...
        objMail.PropertyAccessor.SetProperty("http://schemas.microsoft.com/mapi/id/{00062008-0000-0000-C000-000000000046}/8582000B", False)

    End Sub

    ''' <summary>
    ''' Reads a COM property by its dispatch id through late binding. The "[DispID=n]" member-name
    ''' form is resolved against the item's IDispatch, so this works on any Outlook item object.
    ''' </summary>
    Public Function IsItemModified(ByVal item As Object) As Boolean
        Dim ItemType As System.Type = item.GetType()
        Dim propertyDispId As String = String.Format("[DispID={0}]", 61476)
        ' This dispid represents the property returning True if item is modified but not yet written in the DB
        Dim ItemModified As Boolean = False
        Try
            ' Only a COMException is caught and turned into False; any other exception reaches the
            ' caller.
            ItemModified = CBool(ItemType.InvokeMember(propertyDispId, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.GetProperty, Nothing, item, Nothing))
            Return ItemModified
        Catch ex As System.Runtime.InteropServices.COMException
            WriteLOG("IsItemModified:" & ex.Message, False, 0)
            ' This property does not apply to this item.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the same dispatch-id property that IsItemModified reads. It returns True when the
    ''' call succeeds and False, after logging, on a COMException.
    ''' </summary>
    Public Function SetItemModified(ByVal item As Object, ByVal value As Boolean) As Boolean
        Dim ItemType As System.Type = item.GetType()
        Dim propertyDispId As String = String.Format("[DispID={0}]", 61476)
        Dim args As Object() = {value}
        Try
            ' The binding flags request a property set on the COM object, with value as the single
            ' argument.
            ItemType.InvokeMember(propertyDispId, System.Reflection.BindingFlags.SetProperty Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, item, args)
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            WriteLOG("SetItemModified:" & ex.Message, False, 0)
            ' This property does not apply to this item.
            Return False
        End Try
    End Function
#End Region

#Region "OutlookVersion..."

    ''' <summary>
    ''' Returns a label for an .oft template file: "Mail" for message class IPM.Note, "Appointment"
    ''' for IPM.Appointment, "Unknown" for other classes, and Nothing if the file does not exist.
    ''' </summary>
    Public Function GetOFTIcon(strOFTFile As String) As String

        Dim objTplFromFile As Object

        On Error Resume Next

        If Not File.Exists(strOFTFile) Then
            Return Nothing
        End If

        ' Opening the template creates a new, unsaved item in Outlook just to read its message
        ' class.
        objTplFromFile = gobjOutlook.CreateItemFromTemplate(strOFTFile)

        ' The comparison is exact, so a derived class such as "IPM.Note.Something" is reported as
        ' "Unknown".
        Select Case objTplFromFile.MessageClass
            Case "IPM.Note"
                Return "Mail"
            Case "IPM.Appointment"
                Return "Appointment"
            Case Else
                WriteLOG("! Unknown OFT type: " & objTplFromFile.MessageClass, False, 0)
                Return "Unknown"
        End Select

    End Function

    Public Function EXLDNSender2EMail(objRDOMail As Redemption.RDOMail) As String

        On Error Resume Next

        Dim objRDORecip As Redemption.RDOAddressEntry

        objRDORecip = objRDOMail.Sender

    End Function

#End Region

#Region "Miscellaneous..."

    ' Namen aller verfuegbaren Datenspeicher erfassen und auf Duplikate checken
    Public Sub CheckForDuplicateDatastores()

        ' <st.Name> in the first message is a placeholder that is replaced with the duplicate
        ' store name before display. The second text is passed as the dialog's extra detail.
        Dim cMsg As String = "Sie verwenden mehr als eine Datendatei mit dem Namen '<st.Name>' - dies kann zu Problemen beim Zugriff auf Ordner führen, die unter identischen Namen in mehreren Datendateien vorhanden sind! Es wird dringend empfohlen, den Datendateien eindeutige Namen zu geben! Klicken Sie auf das Symbol unten links für weitere Informationen..."
        Dim cMsg2 As String = "Um den Namen einer Datendatei zu ändern, klicken Sie mit der rechten Maustaste auf den Namen in der Outlook-Ordneransicht und wählen 'Datendateieigenschaften' bzw. 'Eigenschaften für <Datendateiname>' im Kontextmenü an. Im dann folgenden Dialog klicken Sie auf 'Erweitert' und geben im Feld 'Name' den eindeutigen Namen für die Datendatei ein. Schließen Sie dann alle Dialoge mit einem Klick auf 'OK'..."

        Dim arrStoreNames As New ArrayList
        Dim i As Integer
        Dim objStore As Redemption.RDOStore = Nothing

        Try
            ' Walks all stores of the shared session in order and remembers each name.
            ' ArrayList.Contains compares strings case-sensitively, so names that differ only in
            ' case are not reported.
            For Each objStore In gobjRDO.Stores
                If DoProto Then WriteLOG("CFDDS/Checking " & objStore.Name, False, 0)
                ' Every name is added after the check, so the warning appears once for each
                ' repeat. Three stores with the same name give two warnings.
                If arrStoreNames.Contains(objStore.Name) Then
                    If DoProto Then WriteLOG("CFDDS/Duplicate: " & objStore.Name, False, 0)
                    i = MsgBoxEx(Replace(cMsg, "<st.Name>", objStore.Name), Nothing, eIcons.vbExclamation, 1, 1, False, "", cMsg2, "", -1, -1, 0, Nothing, False, False, False)
                    DoEvents()
                End If
                arrStoreNames.Add(objStore.Name)
            Next
        Catch ex As Exception
            WriteLOG("! CheckForDuplicateDatastores: " & ex.Message, False, 0)
        Finally
            objStore = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns strSubj followed by " -" and a six-digit number one higher than the highest number
    ''' already used with that subject in fld. For example, subjects "Report -000041" and "Report
    ''' -000042" give "Report -000043"; a folder with no match gives "Report -000001".
    ''' </summary>
    Public Function GetNextNumberSubj(ByRef fld As Redemption.RDOFolder2, strSubj As String) As String
        On Error Resume Next
        GetNextNumberSubj = ""
        Dim strTmp As String
        Dim intNr As Integer
        Dim intMaxTMsg As Integer = 0
        Dim strTMsgText As String

        Dim objItm As Redemption.RDOMail

        ' DoEvents inside the loop keeps the UI responsive while a large folder is scanned.
        For Each objItm In fld.Items
            strTMsgText = objItm.Subject
            If strTMsgText.StartsWith(strSubj) Then
                ' The last eight characters must be " -" followed by exactly six digits. Other
                ' endings, such as "Report -42", are ignored.
                strTmp = Right(strTMsgText, 8)
                If Left(strTmp, 2) = " -" Then
                    strTmp = Mid(strTmp, 3)
                    If Len(strTmp) = 6 And IsNumeric(strTmp) Then
                        intNr = CInt(Val(strTmp))
                        If intNr > intMaxTMsg Then intMaxTMsg = intNr
                    End If
                End If
            End If
            DoEvents()
        Next

        ' When the highest number is already 999999 there is no next six-digit number, so the user
        ' is warned and the result stays empty.
        If intMaxTMsg >= 999999 Then
            If DoSounds Then Beep()
            MsgBox(IIf(CurrLang = SprachCode.Deutsch, "Automatische Nummerierung konnte keine freie Nummer finden...", "Automatic numbering wasn't able to find an unused number..."), MsgBoxStyle.Exclamation, txtTitel)
        Else
            intMaxTMsg += 1
            strTMsgText = strSubj & " -" & Format(intMaxTMsg, "000000")
            GetNextNumberSubj = strTMsgText
        End If

    End Function

#End Region

#Region "RDO..."

    ''' <summary>
    ''' Returns the RDO folder for a path of the form \\Store\Folder\Sub, creating each missing
    ''' subfolder on the way. It returns Nothing when the top-level store folder cannot be found.
    ''' </summary>
    Public Function CreateOutlFolderPath(strFolderpath As String, objRDOSess As Redemption.RDOSession) As Redemption.RDOFolder2

        On Error Resume Next

        ' A leading double backslash is stripped so that Split yields the store name as element 0.
        ' It is added back for the root lookup.
        If strFolderpath.StartsWith("\\") Then strFolderpath = Mid(strFolderpath, 3)

        Dim i As Integer, strName As String
        Dim objRDOFld As Redemption.RDOFolder2, objSubFld As Redemption.RDOFolder2, blnFound As Boolean

        ' Cache Outlook |\\Folder\SubFolder
        Dim arrFolderpath As Object = Split(strFolderpath, "\")

        ' Get Header
        objRDOFld = objRDOSess.GetFolderFromPath("\\" & arrFolderpath(0))
        ' The root folder is never created, so a path naming an unknown store returns Nothing.
        If objRDOFld Is Nothing Then Return Nothing

        ' Crawl through all subfolders
        For i = 1 To UBound(arrFolderpath)
            ' Example: "\\Personal\Projects\2024" splits into Personal, Projects and 2024.
            ' Starting from the root, the code steps into or creates Projects, then 2024.
            strName = arrFolderpath(i)
            blnFound = False
            For Each objSubFld In objRDOFld.Folders
                ' Subfolder names are compared without regard to case, so an existing "projects"
                ' is reused rather than duplicated.
                If objSubFld.Name.ToLower = strName.ToLower Then
                    objRDOFld = objSubFld
                    blnFound = True
                    Exit For
                End If
            Next
            ' A missing subfolder is added and then looked up again by name, so the walk continues
            ' from the newly created folder.
            If Not blnFound Then
                objRDOFld.Folders.Add(strName)
                objRDOFld = objRDOFld.Folders.Item(strName)
            End If
        Next

        Return objRDOFld

    End Function

    ''' <summary>
    ''' Returns the Outlook major version as an integer, taken from the running Outlook if
    ''' available, otherwise from the RDO session, and 0 when neither exists. Callers compare
    ''' against 12 and 15 to choose code paths.
    ''' </summary>
    Public Function GetOutlookVersion() As Integer

        If gobjOutlook IsNot Nothing Then
            ' Val reads the leading number of a version string such as "16.0.1234", and the
            ' Integer return type keeps 16.
            Return Val(gobjOutlook.Version)
        ElseIf gobjRDO IsNot Nothing Then
            Dim tmpVer As String = gobjRDO.OutlookVersion
            ' Keeping only the part before the first dot gives the same major number as the Val
            ' branch; the string is converted to Integer on return.
            tmpVer = Split(tmpVer, ".")(0)
            Return tmpVer
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Returns True when the active explorer's current folder lives in an IMAP store, and shows
    ''' ErrorMsg to the user in that case if it is not empty. Any failure, such as having no
    ''' explorer, gives False.
    ''' </summary>
    Public Function IsIMAP(ErrorMsg As String) As Boolean

        Dim IMAP As Boolean
        Dim objRDOFolder As Redemption.RDOFolder2 = Nothing
        Dim objRDOStore As Redemption.RDOStore2 = Nothing

        Try
            IMAP = False
            ' The Outlook folder is converted into its RDO counterpart so that the store kind can
            ' be read.
            objRDOFolder = gobjRDO.GetRDOObjectFromOutlookObject(gobjOutlook.ActiveExplorer.CurrentFolder)
            objRDOStore = objRDOFolder.Store
            If objRDOStore.StoreKind = Redemption.TxStoreKind.skIMAP4 Then
                IMAP = True
                If ErrorMsg <> "" Then MsgBoxError(ErrorMsg, "", "", False)
            End If
        Catch e As Exception
            WriteLOG("! IsIMAP error: " & e.Message, False, 0)
            IMAP = False
        Finally
            If DoProto Then WriteLOG("IsIMAP: " & IMAP.ToString, False, 0)
            ' Both RDO objects are released in Finally, so they are freed on every exit path.
            If objRDOFolder IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOFolder)
                objRDOFolder = Nothing
            End If
            If objRDOStore IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOStore)
                objRDOStore = Nothing
            End If
        End Try

        Return IMAP

    End Function

    ' RegKey fuer Categories abfragen (nur fuer Outlook < Nevis)...
    Public Function GetCatRegKey() As String

        ' Builds the version key from the major version, for example 11 becomes "11.0", which
        ' gives "Software\Microsoft\Office\11.0\Outlook\Categories".
        Dim strKey As String = GetOutlookVersion() & ".0"

        Return "Software\Microsoft\Office\" & strKey & "\Outlook\Categories"

    End Function

    ''' <summary>
    ''' Fills the shared category data. Below Outlook 12 it reads the registry master list into the
    ''' 1-based arrCatList, or falls back to a fixed German default list, and sorts it. From version
    ''' 12 on it fills dctCategories from the RDO session instead. The return value is True whenever
    ''' categories were loaded.
    ''' </summary>
    Public Function GetCatListFromReg() As Boolean

        Dim strCat As String
        Dim i, intTmp As Integer
        Dim objTmp As Object
        Dim strTmp As String
        Dim arrTmp() As String
        Dim blnRslt As Boolean

        ' Fixed German category names, used only when the registry provides no categories on
        ' Outlook versions below 12.
        Dim arrColorCat As String() = {"Favoriten", "Feiertag", "Festtagsgrüße", "Geschäftlich", "Geschenke", _
                                       "Hauptkunde", "Ideen", "International", "Konkurrenz", "Persönlich", _
                                       "Schlüsselpersonen", "Status", "Strategien", "Telefonanrufe", "Verschiedenes", _
                                       "Wartet", "Wichtige Kontakte", "Zeit und Ausgaben", "Ziele", "Zulieferer"}

        Dim objRegCat As Microsoft.Win32.RegistryKey
        ' Evtl. Outlook-11 22-Farben-Std.-Kategorien (deutsch)...
        Dim objColorDict As New Dictionary(Of String, String)
        Dim strName As String

        On Error Resume Next

        ' The result and the shared list are reset first, so an early exit leaves cntCatList at 0
        ' and the array with only its unused element 0.
        GetCatListFromReg = False
        cntCatList = 0
        ReDim arrCatList(cntCatList)

        ' Get Categories from System registry
        If GetOutlookVersion() < 12 Then

            ' The key is opened read-only under the current user. If it does not exist, the
            ' function ends with False.
            objRegCat = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(GetCatRegKey, False)
            If objRegCat Is Nothing Then Exit Function
            ' If the value is missing, the "" default arrives as a String; a stored value arrives
            ' as a byte array, so the type test below tells the two cases apart.
            objTmp = objRegCat.GetValue("MasterList", "")
            objRegCat.Close()

            ' A string here means no binary master list exists, so nothing is parsed and the fixed
            ' defaults below are used.
            If LCase(TypeName(objTmp)) = "string" Then
            Else
                ' Kategorienliste uebernehmen...
                intTmp = UBound(objTmp)
                If intTmp > 0 Then

                    strTmp = ""
                    For i = 0 To UBound(objTmp)
                        ' Every non-zero byte becomes one character and zero bytes are skipped, so
                        ' text stored with zero high bytes turns back into plain characters.
                        If objTmp(i) <> 0 Then strTmp = strTmp & Chr(objTmp(i))
                    Next

                    ' The master list separates category names with semicolons. Entries that are
                    ' empty or only blanks are skipped, and the rest are stored from index 1.
                    arrTmp = Split(strTmp, ";")
                    ' Zunaechst gefundene Kategorien erfassen...
                    cntCatList = 0
                    For i = LBound(arrTmp) To UBound(arrTmp)
                        If Trim(arrTmp(i)) <> "" Then
                            cntCatList = cntCatList + 1
                            ReDim Preserve arrCatList(cntCatList)
                            arrCatList(cntCatList) = arrTmp(i)
                        End If
                    Next

                End If
            End If

            ' Reaching this point with a count of 0 means the registry provided nothing usable,
            ' covering both a missing value and an empty list.
            If cntCatList = 0 Then
                ' cntCatList ist immer noch 0, wir haben also offenbar keine Kategorien gefunden => Fest einsetzen...
                For i = LBound(arrColorCat) To UBound(arrColorCat)
                    cntCatList = cntCatList + 1
                    ReDim Preserve arrCatList(cntCatList)
                    arrCatList(cntCatList) = arrColorCat(i)
                Next
            End If

            If cntCatList > 0 Then
                ' The sort covers indices 1 to cntCatList, leaving the unused element 0 out of the
                ' order.
                blnRslt = QuickSortStrings(arrCatList, 1, cntCatList)
                GetCatListFromReg = True
            End If

        Else

            ' ObjModel-call
            Dim objARDOCats As Redemption.RDOCategory

            ' The six English default color category names are shown under German labels. All
            ' other names keep their own text.
            With objColorDict
                .Add("Blue Category", "Blaue Kategorie")
                .Add("Green Category", "Grüne Kategorie")
                .Add("Orange Category", "Orange Kategorie")
                .Add("Purple Category", "Lila Kategorie")
                .Add("Red Category", "Rote Kategorie")
                .Add("Yellow Category", "Gelbe Kategorie")
            End With

            ' The dictionary is rebuilt on every call, so categories removed in Outlook do not
            ' linger from an earlier load.
            dctCategories.Clear()

            For Each objARDOCats In gobjRDO.Categories
                If objColorDict.ContainsKey(objARDOCats.Name) Then
                    strName = objColorDict(objARDOCats.Name)
                Else
                    strName = objARDOCats.Name
                End If
                ' When two categories map to the same display name, only the first one enumerated
                ' is kept. Adding a duplicate key would throw.
                If Not dctCategories.ContainsKey(strName) Then
                    dctCategories.Add(strName, objARDOCats)
                End If
            Next

            ' In this branch arrCatList is left with only element 0, so callers on version 12 and
            ' later must read dctCategories.
            cntCatList = dctCategories.Count
            GetCatListFromReg = True
            objARDOCats = Nothing

        End If

    End Function

    ''' <summary>
    ''' Returns the folder's path with every "%2F" turned back into "/", so a folder name containing
    ''' a slash reads normally. It returns an empty string for Nothing or for an object without a
    ''' readable FolderPath.
    ''' </summary>
    Public Function GetFolderPath(objFolder As Object, Optional strTrenner As String = "\") As String

        Dim strTmp As String

        On Error Resume Next

        GetFolderPath = ""

        If objFolder Is Nothing Then Exit Function
        strTmp = objFolder.FolderPath
        ' The first read only tests whether FolderPath is available; with On Error Resume Next, a
        ' failure leaves Err set and the function returns an empty string.
        If Err.Number = 0 Then
            strTmp = Replace(objFolder.FolderPath, "%2F", "/")
            Return strTmp
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the shared arrAccounts list (1-based, count in cntAccounts) from the session's
    ''' account order, records gstrDefAccount, and sorts the list unless a stored setting turns
    ''' sorting off. It returns True only when an account order list was obtained and walked.
    ''' </summary>
    Public Function GetAccounts(Optional ByRef objRDOSess As Redemption.RDOSession = Nothing) As Boolean

        Dim strTmp As String
        Dim blnTempRDOSess As Boolean = False

        Dim objRDOAccs As Redemption.RDOAccounts = Nothing
        Dim objRDOAccOrder As Redemption.RDOAccountOrderList = Nothing
        Dim objRDOAccount As Redemption.RDOAccount = Nothing
        Dim objRDOAccPOP3 As Redemption.RDOPOP3Account = Nothing
        Dim objRDOAccIMAP As Redemption.RDOIMAPAccount = Nothing
        Dim objRDOAccMAPI As Redemption.RDOMAPIAccount = Nothing
        Dim objRDOAccHTTP As Redemption.RDOHTTPAccount = Nothing
        Dim objRDOAccEx As Redemption.RDOExchangeAccount = Nothing

        On Error Resume Next

        ' Mail accounts property
        GetAccounts = False

        ' If this was not an event call, we have to create a new RDOSession!
        If objRDOSess Is Nothing Then
            ' Without a caller session a temporary one is opened here and logged off at Exit_Here.
            ' A session passed in by the caller is left open.
            objRDOSess = OutlookUtilities.LogOnSession(Nothing, Nothing, False, False)
            blnTempRDOSess = True
        End If

        ' If Accounts cannot be read, the function leaves before touching arrAccounts, so the
        ' previous list stays in place.
        objRDOAccs = objRDOSess.Accounts
        If Err.Number <> 0 Or objRDOAccs Is Nothing Then
            WriteLOG("Error accessing 'Accounts'..." & Err.Description, False, 0)
            GoTo Exit_Here
        Else

            ' The order list is tried for the mail category first, then the address book category,
            ' then the store category. Err is cleared between attempts so each result is tested on
            ' its own error.
            objRDOAccOrder = objRDOAccs.GetOrder(Redemption.rdoAccountCategory.acMail)
            If Err.Number <> 0 Or objRDOAccOrder Is Nothing Then
                ' Try it with the other account type...
                WriteLOG("Error accessing 'AccountCategory.acMail'..." & Err.Description, False, 0)
                Err.Clear()
                objRDOAccOrder = objRDOAccs.GetOrder(Redemption.rdoAccountCategory.acAddressBook)
                If Err.Number <> 0 Or objRDOAccOrder Is Nothing Then
                    WriteLOG("Error accessing 'AccountCategory.acAddressBook'..." & Err.Description, False, 0)
                    Err.Clear()
                    objRDOAccOrder = objRDOAccs.GetOrder(Redemption.rdoAccountCategory.acStore)
                    If Err.Number <> 0 Or objRDOAccOrder Is Nothing Then
                        WriteLOG("Error accessing 'AccountCategory.acStore'..." & Err.Description, False, 0)
                        GoTo Exit_Here
                    End If
                End If
            End If

            ' The list is cleared only after an order list exists, and element 0 stays unused.
            cntAccounts = 0
            ReDim arrAccounts(cntAccounts)

            For Each objRDOAccount In objRDOAccOrder

                ' The stored text depends on the account type. POP3, IMAP and HTTP store
                ' "name|user [smtp]", MAPI stores "name|service", Exchange stores "name|smtp [user
                ' name]", and other types store "name|type text". GetCurrModeFromMail searches
                ' these strings for sender and recipient names and addresses.
                Select Case objRDOAccount.AccountType

                    Case Redemption.rdoAccountType.atPOP3

                        objRDOAccPOP3 = objRDOAccount

                        strTmp = objRDOAccPOP3.Name
                        cntAccounts = cntAccounts + 1
                        ReDim Preserve arrAccounts(cntAccounts)
                        arrAccounts(cntAccounts) = strTmp & "|" & objRDOAccPOP3.UserName & " [" & objRDOAccPOP3.SMTPAddress & "]"
                        If DoProto Then WriteLOG("Acc/POP3: " & strTmp & "|" & objRDOAccPOP3.UserName & " [" & objRDOAccPOP3.SMTPAddress & "]", False, 0)

                    Case Redemption.rdoAccountType.atIMAP

                        objRDOAccIMAP = objRDOAccount

                        strTmp = objRDOAccIMAP.Name
                        cntAccounts = cntAccounts + 1
                        ReDim Preserve arrAccounts(cntAccounts)
                        arrAccounts(cntAccounts) = strTmp & "|" & objRDOAccIMAP.UserName & " [" & objRDOAccIMAP.SMTPAddress & "]"
                        If DoProto Then WriteLOG("Acc/IMAP: " & strTmp & "|" & objRDOAccIMAP.UserName & " [" & objRDOAccIMAP.SMTPAddress & "]", False, 0)

                    Case Redemption.rdoAccountType.atMAPI

                        objRDOAccMAPI = objRDOAccount

                        strTmp = objRDOAccMAPI.Name
                        cntAccounts = cntAccounts + 1
                        ReDim Preserve arrAccounts(cntAccounts)
                        arrAccounts(cntAccounts) = strTmp & "|" & objRDOAccMAPI.ServiceName
                        If DoProto Then WriteLOG("Acc/MAPI: " & strTmp & "|" & objRDOAccMAPI.ServiceName, False, 0)

                    Case Redemption.rdoAccountType.atHTTP

                        objRDOAccHTTP = objRDOAccount

                        strTmp = objRDOAccHTTP.Name
                        cntAccounts = cntAccounts + 1
                        ReDim Preserve arrAccounts(cntAccounts)
                        arrAccounts(cntAccounts) = strTmp & "|" & objRDOAccHTTP.UserName & " [" & objRDOAccHTTP.SMTPAddress & "]"
                        If DoProto Then WriteLOG("Acc/HTTP: " & strTmp & "|" & objRDOAccHTTP.UserName & " [" & objRDOAccHTTP.SMTPAddress & "]", False, 0)

                    Case Redemption.rdoAccountType.atExchange

                        objRDOAccEx = objRDOAccount

                        strTmp = objRDOAccEx.Name
                        cntAccounts = cntAccounts + 1
                        ReDim Preserve arrAccounts(cntAccounts)
                        arrAccounts(cntAccounts) = strTmp & "|" & objRDOAccEx.CurrentUser.SMTPAddress & " [" & objRDOAccEx.CurrentUser.Name & "]"
                        If DoProto Then WriteLOG("Acc/EX: " & strTmp & "|" & objRDOAccEx.CurrentUser.SMTPAddress & " [" & objRDOAccEx.CurrentUser.Name & "]", False, 0)

                    Case Else

                        strTmp = objRDOAccount.Name
                        cntAccounts = cntAccounts + 1
                        ReDim Preserve arrAccounts(cntAccounts)
                        arrAccounts(cntAccounts) = strTmp & "|" & objRDOAccount.AccountTypeStr
                        If DoProto Then WriteLOG("Acc/???: " & strTmp & "|" & objRDOAccount.AccountTypeStr, False, 0)

                End Select

                ' The default account is the name of the first account in account order, taken
                ' before the sort below can move it.
                If cntAccounts = 1 Then gstrDefAccount = strTmp

                WriteLOG("Account found: " & objRDOAccount.AccountTypeStr & " -> " & arrAccounts(cntAccounts), False, 0)

            Next

            ' Sort by SortMode
            strTmp = GetSetting("DranoNia", "OlFeiertage", "SortMode", "0")
            ' Sorting is skipped unless the stored sort mode is "0" (also the default when no
            ' setting exists), so other modes keep the account order.
            If strTmp = "0" Then QuickSortStrings(arrAccounts, 1, cntAccounts)

            GetAccounts = True

        End If

' Both the error exits and the normal path end here, so the temporary session is always logged off
' and the COM objects are released.
Exit_Here:

        If blnTempRDOSess Then
            OutlookUtilities.LogOffSession(objRDOSess)
        End If


        ' Objekte ebenfalls freigeben (unbedingt!)...
        If objRDOAccEx IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOAccEx)
        ' Each typed account variable still holds the last account of its type that the loop saw,
        ' and each is released separately.
        If objRDOAccPOP3 IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOAccPOP3)
        If objRDOAccIMAP IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOAccIMAP)
        If objRDOAccMAPI IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOAccMAPI)
        If objRDOAccHTTP IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOAccHTTP)
        If objRDOAccount IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOAccount)
        If objRDOAccs IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOAccs)
        If objRDOAccOrder IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOAccOrder)

    End Function

    ''' <summary>
    ''' Returns the Outlook MAPIFolder matching an RDO folder. It looks the folder up by EntryID
    ''' alone first and, if that fails, again with the store ID as well.
    ''' </summary>
    Public Function MapRDOFolderToOutlFolder(ByRef objRDOFolder As Redemption.RDOFolder) As Outlook.MAPIFolder

        On Error Resume Next

        Dim objNs As Outlook.NameSpace = gobjOutlook.GetNamespace("MAPI")
        Err.Clear()
        ' will fail on CloudStorage Folders in cCombo.vb...
        MapRDOFolderToOutlFolder = objNs.GetFolderFromID(objRDOFolder.EntryID)
        ' The second lookup with the store ID covers folders that the namespace cannot find from
        ' the EntryID alone.
        If Err.Number <> 0 Then
            MapRDOFolderToOutlFolder = objNs.GetFolderFromID(objRDOFolder.EntryID, objRDOFolder.StoreID)
        End If
        ' Only the namespace object is released; the returned folder belongs to the caller.
        If objNs IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objNs) ' objects must be freed (essential!)

    End Function

    ''' <summary>
    ''' Adds to cntFolders and cntMails for theFolder and, if blnSubDirs is set, for its subfolders
    ''' recursively. The counters are ByRef running totals, so the caller must start them at 0.
    ''' </summary>
    Public Sub CountFoldersMails(theFolder As Redemption.RDOFolder2, blnSubDirs As Boolean, ByRef cntFolders As Integer, ByRef cntMails As Integer)

        Dim subFolder As Redemption.RDOFolder2 = Nothing

        On Error Resume Next

        If theFolder Is Nothing Then Exit Sub
        ' Folders in public folder stores are skipped, as are folders whose default item type is
        ' neither 0 nor 6. A skipped folder's subfolders are not visited either.
        If theFolder.Store.StoreKind = Redemption.TxStoreKind.skPublicFolders Or (theFolder.DefaultItemType <> 0 And theFolder.DefaultItemType <> 6) Then Exit Sub

        ' The folder is counted before its items are read. If reading Items.Count fails, the
        ' folder stays counted but its subfolders are not visited.
        cntFolders = cntFolders + 1
        Err.Clear()
        cntMails = cntMails + theFolder.Items.Count
        If Err.Number <> 0 Then Exit Sub

        ' Search folders are not recursed into, which keeps their results from being walked as if
        ' they were real subfolders.
        If Not theFolder.FolderKind = Redemption.rdoFolderKind.fkSearch Then
            If blnSubDirs Then
                For Each subFolder In theFolder.Folders
                    CountFoldersMails(subFolder, blnSubDirs, cntFolders, cntMails)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the name of the account a mail belongs to. The RDO Account property is tried first,
    ''' then the default account from GetAccounts, then the first account in the session. A mail
    ''' without an EntryID, such as an unsaved external message, leaves the result unset.
    ''' </summary>
    Public Function GetMailAccount(aMail As Object, Optional ByRef objRDOSess As Redemption.RDOSession = Nothing) As String

        Dim strMailAccount As String
        Dim blnTempRDOSess As Boolean = False
        Dim objRDOMail As Redemption.RDOMail = Nothing

        ' Die Logik wurde im Zuge der X-Header 'Marker' angepasst,
        ' da es zuvor Probleme mit Accounts bei Verwendung mehrerer Store (Outlook/Redemption)
        ' gab, die ich so nicht nachvollziehen konnte. Eine Verbesserung (Zuordnung Account zu
        ' Mail) ist in Outlook mitnichten gegeben. Daher wurde nur die Account-Initialisierung
        ' integriert und find nun erst statt, wenn wir einen Account fuer eine Mail benoetigen.

        On Error Resume Next

        ' Mail accounts property
        If objRDOSess Is Nothing Then
            ' A temporary session is opened only when the caller supplies none, and Exit_Here logs
            ' it off.
            objRDOSess = OutlookUtilities.LogOnSession(Nothing, Nothing, False, False)
            blnTempRDOSess = True
        End If
        ' The account list is loaded only if it is empty, through the same session. Because a
        ' session is passed in, GetAccounts does not open one of its own.
        If cntAccounts = 0 Then GetAccounts(objRDOSess)

        If aMail.EntryID Is Nothing Then
            ' Externe E-Mail => kein Account ermittelbar
            GoTo Exit_Here
        End If

        ' An Outlook item is converted to its RDO counterpart; an object whose type name already
        ' contains "RDOMail" is used as it is.
        If TypeName(aMail).Contains("RDOMail") = False Then
            objRDOMail = objRDOSess.GetRDOObjectFromOutlookObject(aMail)
            If Err.Number <> 0 Or objRDOMail Is Nothing Then
                WriteLOG("! GMA - Error accessing Mail via RDO: " & Err.Description, False, 0)
                GoTo Exit_Here
            End If
        Else
            objRDOMail = aMail
        End If

        With objRDOMail
            If .Account IsNot Nothing Then
                strMailAccount = .Account.Name
                If DoProto Then WriteLOG("GMA/RDO: Found account '" & strMailAccount & "'...", False, 0)
            Else

                ' GetAccounts refreshes the list and gstrDefAccount, which is the first account in
                ' account order rather than the first after sorting.
                If GetAccounts(objRDOSess) Then
                    strMailAccount = gstrDefAccount
                    If DoProto Then WriteLOG("GMA/RDO: using default: " & gstrDefAccount, False, 0)
                Else
                    ' When the account list cannot be built, the first entry of the session's
                    ' Accounts collection is used instead.
                    strMailAccount = objRDOSess.Accounts.Item(1).Name
                    If DoProto Then WriteLOG("GMA: using Accounts(1): " & strMailAccount, False, 0)
                End If

                WriteLOG("GMA/RDO: No account found, using default '" & strMailAccount & "'...", False, 0)
            End If
        End With

Exit_Here:

        If blnTempRDOSess Then
            OutlookUtilities.LogOffSession(objRDOSess)
        End If

        If DoProto Then WriteLOG("GMA: returning: " & strMailAccount, False, 0)

        Return strMailAccount

    End Function

    ''' <summary>
    ''' Returns "user|address" for the account that GetMailAccount finds for theMail: user name and
    ''' SMTP address for POP3, IMAP and HTTP accounts, name and service name for MAPI accounts, and
    ''' the session's current user for other account types or when no account is found.
    ''' </summary>
    Public Function GetMailSender(theMail As Object) As String

        ' The "???|???" placeholder remains only if every later step fails under On Error Resume
        ' Next.
        Dim strResult As String = "???|???"
        Dim strAccount As String
        Dim objAccount As Redemption.RDOAccount = Nothing
        Dim objPOPAcc As Redemption.RDOPOP3Account = Nothing
        Dim objIMAPAcc As Redemption.RDOIMAPAccount = Nothing
        Dim objMAPIAcc As Redemption.RDOMAPIAccount = Nothing
        Dim objHTTPAcc As Redemption.RDOHTTPAccount = Nothing

        On Error Resume Next

        ' GetMailAccount is called without a session, so it opens and closes a temporary one for
        ' this lookup.
        strAccount = GetMailAccount(theMail)
        ' The account is looked up by name in the shared session's Accounts collection.
        objAccount = gobjRDO.Accounts(strAccount)
        If objAccount IsNot Nothing Then
            With objAccount
                Select Case .AccountType
                    Case Redemption.rdoAccountType.atPOP3
                        objPOPAcc = objAccount
                        strResult = objPOPAcc.UserName & "|" & objPOPAcc.SMTPAddress
                    Case Redemption.rdoAccountType.atIMAP
                        objIMAPAcc = objAccount
                        strResult = objIMAPAcc.UserName & "|" & objIMAPAcc.SMTPAddress
                    Case Redemption.rdoAccountType.atHTTP
                        objHTTPAcc = objAccount
                        strResult = objHTTPAcc.UserName & "|" & objHTTPAcc.SMTPAddress
                    Case Redemption.rdoAccountType.atMAPI
                        objMAPIAcc = objAccount
                        strResult = objMAPIAcc.Name & "|" & objMAPIAcc.ServiceName
                    Case Else
                        strResult = gobjRDO.CurrentUser.Name & "|" & gobjRDO.CurrentUser.SMTPAddress
                End Select
            End With
        Else
            ' When the account name cannot be resolved, the session's current user supplies the
            ' name and SMTP address.
            strResult = gobjRDO.CurrentUser.Name & "|" & gobjRDO.CurrentUser.SMTPAddress
        End If

        If objAccount IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objAccount)
        If objPOPAcc IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objPOPAcc)
        If objIMAPAcc IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objIMAPAcc)
        If objMAPIAcc IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objMAPIAcc)
        If objHTTPAcc IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objHTTPAcc)

        Return strResult

    End Function

    ''' <summary>
    ''' Appends strCatName to the item's semicolon-separated Categories string unless it is already
    ''' there. Examples: "A;B" becomes "A;B;C"; "A;" becomes "A;C"; an empty or missing value
    ''' becomes "C". The item is not saved.
    ''' </summary>
    Public Sub AddCategory(ByRef objRDOMail As Object, strCatName As String)

        Dim strCats As String

        Try

            strCats = CStr(objRDOMail.Categories)

            If strCats IsNot Nothing Then
                ' The presence test is a case-insensitive substring match, so a name contained in
                ' a longer category name also counts as present.
                If strCats.ToLower.Contains(strCatName.ToLower) Then Exit Sub
            End If

            ' A Nothing value compares equal to "" in Visual Basic, so a mail with no categories
            ' takes this branch.
            If strCats = "" Then
                strCats = strCatName
            Else
                If strCats.EndsWith(";") Then
                    strCats = strCats & strCatName
                Else
                    strCats = strCats & ";" & strCatName
                End If
            End If

            objRDOMail.Categories = strCats

        Catch ex As Exception
            WriteLOG("AddCategory: " & ex.Message, False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Removes every list entry exactly equal to strCatName from the semicolon-separated Categories
    ''' string. Example: "A;B;C" with "B" gives "A;C". The item is not saved.
    ''' </summary>
    Public Sub RemoveCategory(ByRef objRDOMail As Object, strCatName As String)

        Dim i As Integer
        Dim objTmp As Object
        Dim strNewCats As String
        Dim strCats As String

        Try

            strCats = objRDOMail.Categories

            If strCats IsNot Nothing Then
                ' This quick exit uses a case-sensitive substring test, so a name differing only
                ' in case leaves the categories unchanged.
                If Not strCats.Contains(strCatName) Then Exit Sub
            End If

            objTmp = Split(strCats, ";")

            strNewCats = ""
            For i = 0 To UBound(objTmp)
                ' Entries are compared whole and case-sensitively, so "B" does not remove "Bb" or
                ' " B" with a leading blank.
                If objTmp(i) <> strCatName Then
                    strNewCats = strNewCats & objTmp(i) & ";"
                End If
            Next
            ' The loop leaves a trailing semicolon after each kept entry; the last one is cut off
            ' here.
            If Len(strNewCats) > 0 Then strNewCats = Left(strNewCats, Len(strNewCats) - 1)

            objRDOMail.Categories = strNewCats

        Catch ex As Exception
            WriteLOG("RemoveCategory: " & ex.Message, False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Raised by the WithEvents search folder when its search finishes. It sets the flag that
    ''' FindContact polls.
    ''' </summary>
    Private Sub ContactTmpSearch_OnSearchComplete() Handles ContactTmpSearch.OnSearchComplete

        SearchDone = True

    End Sub

    ''' <summary>
    ''' Shared between FindContact and the completion handler. FindContact resets it before each
    ''' search starts.
    ''' </summary>
    Dim SearchDone As Boolean = False

    ''' <summary>
    ''' Searches the default store for a contact whose first e-mail address contains strEMail and
    ''' returns it in cnt. It creates a temporary search folder, waits for the search to complete,
    ''' reopens the first hit by EntryID, and then deletes the search folder. It returns True only
    ''' when a contact was opened.
    ''' </summary>
    Public Function FindContact(strEMail As String, ByRef cnt As Redemption.RDOContactItem) As Boolean

        Dim strEntryID As String, strParentStoreID As String
        Dim objRDOFolders As Redemption.RDOFolders = gobjRDO.Stores.DefaultStore.SearchRootFolder.Folders
        Dim objRDOStore As Redemption.RDOStore = Nothing
        Dim objRDOSearch As Redemption.RDOSearchFolder = Nothing

        On Error Resume Next

        cnt = Nothing

        FindContact = False

        ' Evtl. vorhandenes Tmp-Subfolder loeschen...
        For Each objRDOSearch In objRDOFolders
            ' A search folder left behind by an earlier run under the same fixed name is deleted
            ' first, so the new one can be created under that name.
            If objRDOSearch.Name = "OlFeiertageTmpSearch" Then
                objRDOSearch.Delete()
                Exit For
            End If
        Next

        ' Assigning the WithEvents field connects OnSearchComplete to the handler above. The
        ' module holds a single such field, so only one search runs at a time.
        ContactTmpSearch = objRDOFolders.AddSearchFolder("OlFeiertageTmpSearch", Redemption.rdoSearchTemplateId.stCustom)

        With ContactTmpSearch
            .SearchContainers.Add(gobjRDO.Stores.DefaultStore.IPMRootFolder)
            ' Single quotes in the address are doubled so that the value stays one SQL string
            ' literal. The LIKE pattern matches the address anywhere within EMail1Address.
            .SearchCriteria.AsSQL = "(MessageClass LIKE 'IPM.Contact%') AND (EMail1Address LIKE '%" & Replace(strEMail, "'", "''") & "%')"
            .IsRecursiveSearch = True
            .IsForegroundSearch = False
            SearchDone = False
            .Start()

            ' It polls every 10 ms and pumps messages with DoEvents until the OnSearchComplete
            ' handler sets SearchDone, or for 30 seconds when the search never completes.
            Dim datTimeout As Date = Now.AddSeconds(30)
            Do While Not SearchDone And Now < datTimeout
                System.Threading.Thread.Sleep(10)
                DoEvents()
            Loop

            ' Check results
            If .Items.Count > 0 Then

                ' Get EntryID to recreate item
                strEntryID = .Items.Item(1).EntryID
                ' The parent's store ID is kept so that the item can be reopened with the store as
                ' well if opening by EntryID alone fails.
                strParentStoreID = .Items.Item(1).Parent.StoreID

                Err.Clear()
                ' Opening the item by ID from the shared session returns a standalone object that
                ' remains usable after the search folder is deleted.
                cnt = gobjRDO.GetMessageFromID(strEntryID)

                If Err.Number <> 0 Or cnt Is Nothing Then
                    Err.Clear()
                    cnt = gobjRDO.GetMessageFromID(strEntryID, strParentStoreID)
                End If

                FindContact = cnt IsNot Nothing

            End If

        End With

        ' The temporary search folder is removed whether or not a contact was found.
        ContactTmpSearch.Delete()

        If objRDOSearch IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOSearch)
            objRDOSearch = Nothing
        End If

        If objRDOFolders IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOFolders)
            objRDOFolders = Nothing
        End If

        If objRDOStore IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objRDOStore)
            objRDOStore = Nothing
        End If

        DoEvents()

    End Function

    ''' <summary>
    ''' Locates Outlook, then creates the shared RDO session on the first successful call, points
    ''' the Redemption and profile-manager loaders at their DLLs, and attaches to Outlook's MAPI
    ''' session or logs on. It returns False when no Outlook install is found or the session cannot
    ''' be set up. Calls after the first return True without redoing the setup.
    ''' </summary>
    Public Function InitRDOs(strAppDomainPath As String, Optional objOutl As Outlook.Application = Nothing) As Boolean

        Dim strTmp As String
        Dim intRet As Integer
        Dim strPath As String, strMsg As String
        Dim blnFound As Boolean
        Dim strPath32 As String = ""
        Dim strPath64 As String = ""

        On Error Resume Next

        blnFound = False
        ' Outlook install roots for major versions 9 through 16 are checked in the native registry
        ' view and then under Wow6432Node. The first path found ends the search.
        For intVer As Integer = 9 To 16
            Dim objPath As Object = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Office\" & intVer & ".0\Outlook\InstallRoot", "Path", "")
            If objPath & "" = "" Then
                objPath = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Office\" & intVer & ".0\Outlook\InstallRoot", "Path", "")
                If objPath & "" <> "" Then
                    blnFound = True
                    Exit For
                End If
            Else
                blnFound = True
                Exit For
            End If
        Next

        If Not blnFound Then

            ' The warning is skipped once the setting holds "0"; a MsgBoxEx result above 256
            ' stores that value together with a second setting.
            strTmp = GetSetting("DranoNia", "OlFeiertage", "OutlookWarning", "")
            If strTmp <> "0" Then
                intRet = MsgBoxEx("Kein Outlook auf diesem System gefunden, Verwendung von Outlook-Funktionen mit diesem Add-In nicht möglich!", Nothing, eIcons.vbExclamation, 0, 0, True, "", "", "Nicht mehr prüfen, Outlook wird nicht benötigt", -1, -1, 0, Nothing, False, False, False)
                If intRet > 256 Then
                    SaveSetting("DranoNia", "OlFeiertage", "OutlookWarning", "0")
                    SaveSetting("DranoNia", "OlFeiertage", "NoOutlookInstalled", "1")
                End If
            End If
            InitRDOs = False
            OutlookInstalled = False

        Else

            ' The result is set to True before the guard, so repeated calls after the first one
            ' report success even if that first setup failed.
            InitRDOs = True
            If RDOsInited Then Exit Function
            RDOsInited = True

            If DoProto Then WriteLOG("InitRDOs in " & strAppDomainPath, True, 0)

            ' When neither Redemption DLL sits in the application folder, the code may switch to a
            ' fixed folder picked by user and computer name. Otherwise the application folder is
            ' used.
            If Not File.Exists(strAppDomainPath & "STPRL32.dll") And Not File.Exists(strAppDomainPath & "STPRL64.dll") Then
                Dim strUser As String = NetworkUserName().ToLower
                Dim strComputer As String = NetworkComputerName().ToLower
                If DoProto Then WriteLOG("NI: " & strUser & " | " & strComputer, True, 0)
                If (strUser = "devuser1" Or strUser = "devuser2") And (strComputer.Contains("-i5") Or strComputer.Contains("devvm01") Or strComputer.Contains("-dev")) Then
                    strPath32 = "D:\VS\DranoNia\Outlook-Add-Ins\"
                    strPath64 = strPath32
                Else
                    strPath32 = AddSlash(strAppDomainPath)
                    strPath64 = strPath32
                End If
            Else
                strPath32 = AddSlash(strAppDomainPath)
                strPath64 = strPath32
            End If

            ' The 32-bit and 64-bit paths always point to the same folder; the loader picks the
            ' DLL that matches the process bitness.
            RedemptionLoader.DllLocation32Bit = strPath32 & "STPRL32.dll"
            RedemptionLoader.DllLocation64Bit = strPath64 & "STPRL64.dll"
            ProfManLoader.DllLocation32Bit = strPath32 & "ProfMan32.dll"
            ProfManLoader.DllLocation64Bit = strPath64 & "ProfMan64.dll"

            ' If the DLLs are still not found, the install path stored in the current user's
            ' registry is tried, first in the normal key and then under Wow6432Node.
            If Not File.Exists(strPath32 & "STPRL32.dll") And Not File.Exists(strPath32 & "STPRL64.dll") Then
                WriteLOG("! RDO DLLs not found at " & strPath32 & "...", True, 0)
                strPath = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\DranoNia\OlFeiertage", "InstallPath", "")
                WriteLOG("! Search path/1: " & strPath, False, 0)
                If strPath = "" Then
                    strPath = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Wow6432Node\DranoNia\OlFeiertage", "InstallPath", "")
                    WriteLOG("! Search path/2: " & strPath, True, 0)
                    If strPath <> "" Then
                        strPath32 = AddSlash(strPath)
                        strPath64 = strPath32
                        RedemptionLoader.DllLocation32Bit = strPath32 & "STPRL32.dll"
                        RedemptionLoader.DllLocation64Bit = strPath64 & "STPRL64.dll"
                        ProfManLoader.DllLocation32Bit = strPath32 & "ProfMan32.dll"
                        ProfManLoader.DllLocation64Bit = strPath64 & "ProfMan64.dll"
                    End If
                Else
                    strPath32 = AddSlash(strPath)
                    strPath64 = strPath32
                    RedemptionLoader.DllLocation32Bit = strPath32 & "STPRL32.dll"
                    RedemptionLoader.DllLocation64Bit = strPath64 & "STPRL64.dll"
                    ProfManLoader.DllLocation32Bit = strPath32 & "ProfMan32.dll"
                    ProfManLoader.DllLocation64Bit = strPath64 & "ProfMan64.dll"
                End If
            End If

            strMsg = ""
            Err.Clear()
            ' Creating the session through the loader uses the DLL paths set above. On failure the
            ' user is told, OutlookInstalled is cleared, and both paths are shown in the message.
            gobjRDO = RedemptionLoader.new_RDOSession()
            If Err.Number <> 0 Or gobjRDO Is Nothing Then
                strMsg = IIf(CurrLang = SprachCode.Deutsch, "Fehler bei Initialisierung der RDO-Schnittstelle: ", "Error initializing RDO interface: ")
                InitRDOs = False
                OutlookInstalled = False
                If DoSounds Then Beep()
                MsgBox(strMsg & Err.Description & vbCrLf & vbCrLf & strPath32 & vbCrLf & strPath64, MsgBoxStyle.Exclamation, txtTitel)
            Else
                Err.Clear()
                ' Attaching Outlook's own MAPI object makes RDO share the session of the running
                ' Outlook instead of opening a second logon.
                If gobjOutlook IsNot Nothing Then
                    gobjRDO.MAPIOBJECT = gobjOutlook.Session.MAPIOBJECT
                End If
                ' Logon is used when there is no Outlook object or when attaching its session
                ' failed. A Logon failure ends setup, leaving gobjRDOUtils and gobjRDOOutbox
                ' unset.
                If Err.Number <> 0 Or gobjOutlook Is Nothing Then
                    Err.Clear()
                    gobjRDO.Logon()
                    If Err.Number <> 0 Then
                        InitRDOs = False
                        strMsg = "! RDO/Logon failed: "
                        WriteLOG(strMsg & Err.Description, True, 0)
                        GoTo Exit_Here
                    End If
                    strMsg = "Using RDO/Logon..."
                    ' Records that this module performed the logon itself.
                    RDOsLoggedOn = True
                    WriteLOG(strMsg, True, 0)
                Else
                    strMsg = "Using RDO/MAPIObject..."
                    WriteLOG(strMsg, True, 0)
                End If
                gobjRDOMAPIObject = gobjRDO.MAPIOBJECT
                Err.Clear()
                gobjRDOUtils = RedemptionLoader.new_MAPIUtils()
                If Err.Number <> 0 Or gobjRDOUtils Is Nothing Then
                    MsgBox("Error initializing MAPIUtils: " & Err.Description, MsgBoxStyle.Critical, txtTitel)
                End If
                ' The default outbox is cached once for IsOutbox.
                gobjRDOOutbox = gobjRDO.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderOutbox)
            End If

Exit_Here:
            DoEvents()

        End If

    End Function

    ''' <summary>
    ''' Undoes InitRDOs: releases the cached outbox, drops MAPIUtils, logs the session off if it is
    ''' logged on, and clears RDOsInited so that the next InitRDOs call sets everything up again.
    ''' </summary>
    Public Sub ResetRDOs()

        On Error Resume Next

        If gobjRDOOutbox IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(gobjRDOOutbox)
        If gobjRDOUtils IsNot Nothing Then gobjRDOUtils = Nothing
        If gobjRDO IsNot Nothing Then
            ' Logoff runs only when the session reports it is logged on, which covers a session
            ' that never completed Logon.
            If gobjRDO.LoggedOn Then gobjRDO.Logoff()
            gobjRDO = Nothing
        End If
        RDOsInited = False

    End Sub

#End Region

#Region " W32-Window Class... "

    ' http://www.telerik.com/help/cpp-components/ribbon-interop-noramp-embededapps.html
    Public Class OutlookWin32Window
        Implements System.Windows.Forms.IWin32Window

        ''' <summary>
        ''' Stays IntPtr.Zero until the constructor assigns the handle found by window title.
        ''' </summary>
        Private _windowHandle As IntPtr = IntPtr.Zero
        Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return Me._windowHandle
            End Get
        End Property

        ''' <summary>
        ''' Wraps an Outlook window object as an IWin32Window so that it can act as a dialog owner.
        ''' The window caption is read through late binding, and a top-level window with that title
        ''' is looked up.
        ''' </summary>
        Public Sub New(ByVal windowObject As Object)
            ' Caption is read by reflection, so any window object exposing a Caption property (an
            ' explorer or an inspector) can be passed.
            Dim windowCaption As String = windowObject.[GetType]().InvokeMember("Caption", System.Reflection.BindingFlags.GetProperty, Nothing, windowObject, Nothing).ToString()
            Me._windowHandle = ZalneZa.modOBVATOSubs.FindWindowByTitle(windowCaption, False)
        End Sub
    End Class

#End Region

#Region "GoOnline/..."

    ''' <summary>
    ''' Window wrapper held at module level for other code to use as a dialog owner.
    ''' </summary>
    Public gobjOutlookWindowHandle As System.Windows.Forms.IWin32Window = Nothing
    ''' <summary>
    ''' Records whether Outlook was online before the last GoOffline call. GoOnline reads it when
    ''' UseLastMode is set, so Outlook is only switched back online if it was online before.
    ''' </summary>
    Public OlWasOnline As Boolean = True

    ''' <summary>
    ''' Switches Outlook to offline mode and waits up to five seconds for the namespace to report
    ''' it. The RDO path needs Outlook 12 or later and sets the session's Offline flag; the other
    ''' path needs version 15 or later and runs the ToggleOnline ribbon command. Both paths first
    ''' record the prior state in OlWasOnline and do nothing when Outlook is already offline.
    ''' </summary>
    Public Sub GoOffline(UseRDOs As Boolean)

        Dim CmdBarCtrl As Office.CommandBarControl = Nothing
        Dim objNs As Outlook.NameSpace = Nothing
        Dim objExplorer As Outlook.Explorer = Nothing
        Dim blnRet As Boolean = False
        Dim datTimeout As Date

        Try

            objNs = gobjOutlook.GetNamespace("MAPI")

            If UseRDOs Then

                ' Not supported by RDO...
                If GetOutlookVersion() < 12 Then Exit Sub
                ' The state is saved before any change, so a later GoOnline with UseLastMode can
                ' return Outlook to this state.
                OlWasOnline = (gobjRDO.Offline = False)
                If gobjRDO.Offline Then
                    If DoProto Then WriteLOG("GoOffline: Is allready Offline...", False, 0)
                    Exit Sub
                Else
                    gobjRDO.Offline = True
                    If DoProto Then WriteLOG("Switched to Offline mode...", False, 0)
                    Threading.Thread.Sleep(10)
                    datTimeout = Now.AddSeconds(5)
                    ' The wait polls Outlook's own namespace, since that is where the switch shows
                    ' up in Outlook; after five seconds the routine returns either way.
                    Do While Not objNs.Offline And Now < datTimeout
                        Threading.Thread.Sleep(10)
                    Loop
                End If

            Else

                If GetOutlookVersion() < 15 Then Exit Sub
                objNs = gobjOutlook.GetNamespace("MAPI")
                OlWasOnline = (objNs.Offline = False)
                If objNs.Offline Then
                    If DoProto Then WriteLOG("GoOffline: Is allready Offline...", False, 0)
                    Exit Sub
                Else
                    objExplorer = gobjOutlook.ActiveExplorer
                    If objExplorer IsNot Nothing Then
                        If GetOutlookVersion() < 15 Then
                            ' Must be executed here, otherwise "Pick folder" dialog in Archive won't work!
                            CmdBarCtrl = objExplorer.CommandBars.FindControl(, 5613,,)
                            If CmdBarCtrl IsNot Nothing Then
                                CmdBarCtrl.Execute()
                                blnRet = True
                                If DoProto Then WriteLOG("Switched to Offline mode...", False, 0)
                            Else
                                If DoProto Then WriteLOG("GoOffline/ctrl is nothing...", False, 0)
                            End If
                        Else
                            ' ToggleOnline flips the current state, which is why it runs only
                            ' after confirming that Outlook is online.
                            objExplorer.CommandBars.ExecuteMso("ToggleOnline")
                            blnRet = True
                        End If
                    Else
                        If DoProto Then WriteLOG("GoOffline/objExp is nothing...", False, 0)
                    End If
                    ' The wait runs only when a switch command was actually issued.
                    If blnRet Then
                        datTimeout = Now.AddSeconds(5)
                        Do While Not objNs.Offline And Now < datTimeout
                            Threading.Thread.Sleep(10)
                        Loop
                    End If

                End If

            End If

        Catch ex As Exception
            WriteLOG("! GoOffline: " & ex.Message, False, 0)
        Finally
            ' The control, explorer and namespace are released in Finally on every exit path.
            If CmdBarCtrl IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(CmdBarCtrl)
            CmdBarCtrl = Nothing
            If objExplorer IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objExplorer)
            objExplorer = Nothing
            If objNs IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objNs)
            objNs = Nothing
            Threading.Thread.Sleep(10)
        End Try

    End Sub

    ''' <summary>
    ''' Switches Outlook back online and waits up to five seconds, pumping messages while it waits.
    ''' ForceOnline (RDO path only) switches even when Outlook already seems online. UseLastMode
    ''' leaves Outlook offline when OlWasOnline shows that it was offline before GoOffline ran.
    ''' </summary>
    Public Sub GoOnline(UseRDOs As Boolean, UseLastMode As Boolean, ForceOnline As Boolean)

        Dim CmdBarCtrl As Office.CommandBarControl
        Dim objNs As Outlook.NameSpace
        Dim objExplorer As Outlook.Explorer
        Dim blnRet As Boolean = False
        Dim datTimeout As Date

        Try

            objNs = gobjOutlook.GetNamespace("MAPI")

            If UseRDOs Then

                ' Not supported by old 'CommandBars.FindControl'...
                If GetOutlookVersion() < 12 Then Exit Sub
                ' With ForceOnline set, the state checks are skipped and Offline is set to False
                ' in any case.
                If Not ForceOnline Then
                    ' The routine exits when the session is already online, or when UseLastMode is
                    ' set and Outlook was offline before GoOffline.
                    If Not gobjRDO.Offline Or (UseLastMode And Not OlWasOnline) Then
                        If DoProto Then WriteLOG("GoOnline: Is allready Online or was not Online...", False, 0)
                        Exit Sub
                    End If
                End If
                gobjRDO.Offline = False
                If DoProto Then WriteLOG("Switched to Online mode...", False, 0)
                Threading.Thread.Sleep(10)
                datTimeout = Now.AddSeconds(5)
                ' DoEvents in the wait lets Outlook process the switch while this thread polls.
                Do While objNs.Offline And Now < datTimeout
                    Threading.Thread.Sleep(10)
                    DoEvents()
                Loop

            Else

                If GetOutlookVersion() < 15 Then Exit Sub
                objNs = gobjOutlook.GetNamespace("MAPI")
                ' The same two exit conditions as the RDO path, tested on the namespace, because
                ' ToggleOnline must only be sent while Outlook is offline.
                If Not objNs.Offline Or (UseLastMode And Not OlWasOnline) Then
                    If DoProto Then WriteLOG("GoOnline: Is allready Online or was not Online...", False, 0)
                    Exit Sub
                Else
                    objExplorer = gobjOutlook.ActiveExplorer
                    If objExplorer IsNot Nothing Then
                        If GetOutlookVersion() < 15 Then
                            ' Must be executed here, otherwise "Pick folder" dialog in Archive won't work!
                            CmdBarCtrl = objExplorer.CommandBars.FindControl(, 5613,,)
                            If CmdBarCtrl IsNot Nothing Then
                                CmdBarCtrl.Execute()
                                blnRet = True
                                If DoProto Then WriteLOG("Switched to Online mode...", False, 0)
                            Else
                                If DoProto Then WriteLOG("GoOnline/ctrl is nothing...", False, 0)
                            End If
                        Else
                            ' ToggleOnline flips the state, which is right here because the check
                            ' above confirmed Outlook is offline.
                            objExplorer.CommandBars.ExecuteMso("ToggleOnline")
                            blnRet = True
                        End If
                    Else
                        If DoProto Then WriteLOG("GoOnline/objExp is nothing...", False, 0)
                    End If
                    If blnRet Then
                        datTimeout = Now.AddSeconds(5)
                        Do While objNs.Offline And Now < datTimeout
                            Threading.Thread.Sleep(10)
                            DoEvents()
                        Loop
                    End If
                End If

            End If

        Catch ex As Exception
            WriteLOG("! GoOnline: " & ex.Message, False, 0)
        Finally
            objExplorer = Nothing
            objNs = Nothing
            Threading.Thread.Sleep(10)
        End Try

    End Sub

    ''' <summary>
    ''' Maps an RDO category color to a display color built with the RGB function. For example, red
    ''' is RGB(214, 37, 46), which equals 214 + 37×256 + 46×65536 = 3024342.
    ''' </summary>
    Public Function GetCatColorRGB(cat As Redemption.RDOCategory) As Integer

        If DoProto Then WriteLOG("GetCatColorRGB: " & cat.Name & "/" & cat.Color.ToString, False, 0)

        Select Case cat.Color

            ' Color 0 has its own case and returns white.
            Case 0
                Return RGB(255, 255, 255)

            Case Redemption.rdoCategoryColor.olCategoryColorRed
                Return RGB(214, 37, 46)
            Case Redemption.rdoCategoryColor.olCategoryColorOrange
                Return RGB(240, 108, 21)
            Case Redemption.rdoCategoryColor.olCategoryColorPeach
                Return RGB(255, 202, 76)
            Case Redemption.rdoCategoryColor.olCategoryColorYellow
                Return RGB(255, 254, 61)
            Case Redemption.rdoCategoryColor.olCategoryColorGreen
                Return RGB(74, 182, 63)
            Case Redemption.rdoCategoryColor.olCategoryColorTeal
                Return RGB(64, 189, 149)
            Case Redemption.rdoCategoryColor.olCategoryColorOlive
                Return RGB(133, 154, 82)
            Case Redemption.rdoCategoryColor.olCategoryColorBlue
                Return RGB(50, 103, 184)
            Case Redemption.rdoCategoryColor.olCategoryColorPurple
                Return RGB(97, 61, 180)
            Case Redemption.rdoCategoryColor.olCategoryColorMaroon
                Return RGB(163, 78, 120)

            Case Redemption.rdoCategoryColor.olCategoryColorLightSteel
                Return RGB(196, 204, 221)
            Case Redemption.rdoCategoryColor.olCategoryColorSteel
                Return RGB(140, 156, 189)
            Case Redemption.rdoCategoryColor.olCategoryColorLightGray
                Return RGB(196, 196, 196)
            Case Redemption.rdoCategoryColor.olCategoryColorGray
                Return RGB(165, 165, 165)
            Case Redemption.rdoCategoryColor.olCategoryColorBlack
                Return RGB(28, 28, 28)

            Case Redemption.rdoCategoryColor.olCategoryColorLightRed
                Return RGB(175, 30, 37)
            Case Redemption.rdoCategoryColor.olCategoryColorLightOrange
                Return RGB(177, 79, 13)
            Case Redemption.rdoCategoryColor.olCategoryColorLightPeach
                Return RGB(171, 123, 5)
            Case Redemption.rdoCategoryColor.olCategoryColorLightYellow
                Return RGB(153, 148, 0)
            Case Redemption.rdoCategoryColor.olCategoryColorLightGreen
                Return RGB(53, 121, 43)
            Case Redemption.rdoCategoryColor.olCategoryColorLightTeal
                Return RGB(46, 125, 100)
            Case Redemption.rdoCategoryColor.olCategoryColorLightOlive
                Return RGB(95, 108, 58)
            Case Redemption.rdoCategoryColor.olCategoryColorLightBlue
                Return RGB(42, 81, 145)
            Case Redemption.rdoCategoryColor.olCategoryColorLightPurple
                Return RGB(80, 50, 143)
            Case Redemption.rdoCategoryColor.olCategoryColorLightMaroon
                Return RGB(130, 55, 95)

            ' Unlisted values get the same color as peach.
            Case Else
                Return RGB(255, 202, 76)

        End Select

    End Function

#End Region

#Region "CheckEmailAddress..."

    ''' <summary>
    ''' Tests the lowercased address against a culture-invariant pattern that accepts either a
    ''' quoted local part or a dotted local part ending in a letter or digit, followed by "@" and
    ''' either a bracketed IPv4 literal or dotted domain labels.
    ''' </summary>
    Public Function CheckEMailAddress(emailAddress As String) As Boolean

        Dim strRgxEMail As String = ""

        Try
            ' Source: https://regex101.com/r/nQ9gG0/3
            strRgxEMail = "^(?(" & Chr(34) & ")(" & Chr(34) & ".+?(?<!\\)" & Chr(34) & "@)|(([0-9a-z]((\.(?!\.))|[-!#\$%&'\*\+/=\?\^`\{\}\|~\w])*)(?<=[0-9a-z])@))" & _
                      "(?(\[)(\[(\d{1,3}\.){3}\d{1,3}\])|(([0-9a-z][-\w]*[0-9a-z]*\.)+[a-z0-9][\-a-z0-9]{0,22}[a-z0-9]))$"
            ' The pattern is anchored at both ends, so the whole address must match, and
            ' lowercasing first means only lowercase letters need to appear in the character
            ' classes.
            If Not Regex.IsMatch(emailAddress.ToLower, strRgxEMail, RegexOptions.CultureInvariant) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            WriteLOG("! CheckEMailAddress: " & ex.Message, False, 0)
        End Try

    End Function

#End Region

#Region "Explorer..."

    ''' <summary>
    ''' Returns True when the explorer's current folder is the default outbox of its own store or
    ''' the outbox cached by InitRDOs. It returns False for a missing explorer, for public folder
    ''' stores, and when an error occurs.
    ''' </summary>
    Public Function IsOutbox(ByRef objExpl As Outlook.Explorer) As Boolean

        Dim blnIsOutbox As Boolean = True
        Dim objCurrFolder As Redemption.RDOFolder2 = Nothing
        Dim objOutbox As Redemption.RDOFolder2 = Nothing

        Try

            ' A missing explorer returns False before any RDO call is made.
            If objExpl Is Nothing Then Return False
            ' Ist dies der Outbox-Folder? Oder ein Sub-Folder daran?
            objCurrFolder = gobjRDO.GetRDOObjectFromOutlookObject(objExpl.CurrentFolder)
            ' Public folder stores have no outbox, so they are ruled out before GetDefaultFolder
            ' is called.
            If objCurrFolder.Store.StoreKind = Redemption.TxStoreKind.skPublicFolders Then Return False

            Try
                ' Some stores provide no default outbox; the error is swallowed and only the
                ' cached outbox test below is used.
                objOutbox = objCurrFolder.Store.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderOutbox)
            Catch ex As Exception

            End Try
            If objOutbox IsNot Nothing Then
                ' CompareEntryIDs is used because the same folder can be reached through entry IDs
                ' that differ byte for byte, so a plain string comparison could miss a match.
                If gobjRDO.CompareEntryIDs(objCurrFolder.EntryID, objOutbox.EntryID) Then
                    Return True
                End If
            End If

            Try
                ' This second test catches an explorer showing the primary outbox while its folder
                ' belongs to a store whose own default outbox differs.
                If gobjRDOOutbox IsNot Nothing Then
                    If gobjRDO.CompareEntryIDs(objCurrFolder.EntryID, gobjRDOOutbox.EntryID) Then
                        Return True
                    End If
                End If
            Catch ex As Exception

            End Try

            Return False

        Catch ex As Exception
            ' After logging, the function ends with its default return value, False.
            WriteLOG("! IsOutbox: " & ex.Message, False, 0)
        Finally
            objCurrFolder = Nothing
            objOutbox = Nothing
        End Try

    End Function

#End Region

End Module

Option Strict Off
Option Explicit On 

Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Outlook

Partial Friend Class frmMailTrackForm

    ''' <summary>
    ''' Stores the mail wrapper and its type in fields that Init and Track read later, so both must
    ''' be set before Init runs.
    ''' </summary>
    Public Sub New(ByRef m As IFOutlook.Mail, ByVal mt As OutlookAddin.enmMailType)
        MyBase.New( )

        'This call is required by the Windows Form Designer.
        InitializeComponent( )

        'Add any initialization after the InitializeComponent() call
        mMail = m
        mMailType = mt
    End Sub

    ''' <summary>
    ''' The mail type decides the icon, whose address is matched against contacts, which timestamp
    ''' is stored, whether the row is marked incoming, and whether the new record id is written back
    ''' to the mail.
    ''' </summary>
    Private mMailType As OutlookAddin.enmMailType
    Private mMail As IFOutlook.Mail

    ''' <summary>
    ''' Runs once per form instance because mFormOpen is only set at the end. If the mail already
    ''' names a project and company it tracks at once without showing the form. Otherwise it looks
    ''' up a contact to prefill the fields, then shows the form.
    ''' </summary>
    Public Overrides Sub Init( )
        If mFormOpen Then Exit Sub
        Dim first As Integer
        Dim last As Integer
        Dim current As Integer
        Dim item As IFOutlook.Item
        Dim c As IFOutlook.Contact
        Dim i As IFOutlook.Items
        Dim CurrEmail As String
        Dim ItemEmail As String
        Dim iFound As Boolean
        Dim p As New frmProgress

        ' Received mail gets a version-specific icon. Sent and new mail only change icon under
        ' Office 2003 and otherwise keep the form's existing icon.
        If mMailType = OutlookAddin.enmMailType.mtReceived Then
            Dim strIcon As String
            If OutlookAddin.OlApp.Version = IFOffice.enmVersion.Office2003 Then
                strIcon = "InFocus3.recvmail2003.ico"
            Else
                strIcon = "InFocus3.recvmail.ico"
            End If
            Me.Icon = New System.Drawing.Icon(GetType(frmMailTrackForm).Assembly.GetManifestResourceStream(strIcon))
        Else
            If OutlookAddin.OlApp.Version = IFOffice.enmVersion.Office2003 Then
                Me.Icon = New System.Drawing.Icon(GetType(frmMailTrackForm).Assembly.GetManifestResourceStream("InFocus3.sentmail2003.ico"))
            End If
        End If

        ' A new mail has no sender yet, so the current Outlook user is shown as the sender.
        If mMailType = OutlookAddin.enmMailType.mtNew Then
            txtFrom.Text = OutlookAddin.OlUser.Name
        Else
            txtFrom.Text = mMail.SenderName
        End If
        txtTo.Text = mMail._To
        txtSubject.Text = mMail.Subject

        ' Check to see if e-mail is associated with a project task
        Dim strArr( ) As String
        ' Mileage carries a "project-company" pair. For example, "12-5" gives project 12 and
        ' company 5. It is cleared before Track so the pair is not reused. Any value that does not
        ' split into exactly two parts falls through to the contact lookup.
        If mMail.Mileage <> "" Then
            strArr = Split(mMail.Mileage, "-")
            If strArr.Length = 2 Then
                mMail.Mileage = ""
                mProjId = Convert.ToInt32(strArr(0))
                mCompId = Convert.ToInt32(strArr(1))
                Track( )
                Exit Sub
            End If
        End If

        ' Contacts are sorted by Email1Address so the loop below can binary-search them. The
        ' progress bar's maximum is the contact count.
        i = OutlookAddin.OlContactsFolder.Items
        p.pgbProgress.Maximum = i.Count
        p.pgbProgress.Value = 0
        p.Show( )
        p.Refresh( )
        i.Sort("[Email1Address]")
        iFound = False
        CurrEmail = ""
        ' Received mail matches on the sender's address. Other mail matches on the first
        ' recipient's address, falling back to the To text. Both are lowercased before comparing.
        If mMailType = OutlookAddin.enmMailType.mtReceived Then
            Dim a As IFOutlook.AddressEntry
            a = mMail.Sender
            If a.Address <> "" Then CurrEmail = a.Address.ToLower
            ComObject.ComRelease(a, True)
        Else
            Dim rr As IFOutlook.Recipients
            Dim r As IFOutlook.Recipient
            rr = mMail.Recipients
            r = rr.Item(1)
            If r.Address <> "" Then
                CurrEmail = r.Address.ToLower
            ElseIf mMail._To <> "" Then
                CurrEmail = mMail._To.ToLower
            End If
            ComObject.ComRelease(r, True)
            ComObject.ComRelease(rr, True)
        End If

        If CurrEmail <> "" Then
            first = 0
            ' first and last are exclusive bounds around the 1-based collection indexes. With 7
            ' contacts, first=0 and last=8, so the first probe is item 4. The search ends when the
            ' bounds become adjacent or a match is found.
            last = i.Count + 1
            Do While ((last - first) > 1) And (Not iFound)
                current = (first + last) \ 2
                item = i.Item(current)
                If Not item Is Nothing AndAlso item.ObjectClass = IFOutlook.wrpObjectClass.Contact Then
                    c = item
                    If c.Email1Address = "" Then
                        ItemEmail = ""
                    Else
                        ItemEmail = c.Email1Address.ToLower
                    End If
                    ' A target that sorts after the probed address moves the lower bound up, and
                    ' one that sorts before moves the upper bound down.
                    If CurrEmail > ItemEmail Then
                        first = current
                    ElseIf CurrEmail < ItemEmail Then
                        last = current
                    Else
                        iFound = True
                    End If
                    p.DoBinaryStep()
                Else
                    ' An entry without an address, such as a distribution list, sorts first.
                    first = current
                End If
                ' Every probed item that did not match is released. A matching contact stays in c
                ' so it can be read after the loop.
                If Not item Is Nothing And CurrEmail <> ItemEmail Then
                    ComObject.ComRelease(item, True)
                    item = Nothing
                    c = Nothing ' released with item, so it is not read below
                End If
            Loop
            ' Fields are filled only on an exact address match. Received mail puts the contact's
            ' full name in From, other mail puts it in To, and the company name goes into the
            ' company query.
            If c Is Nothing Then
                txtCompQuery.Text = ""
            ElseIf c.Email1Address = "" Then
                txtCompQuery.Text = ""
            ElseIf CurrEmail = c.Email1Address.ToLower Then
                If mMailType = OutlookAddin.enmMailType.mtReceived Then
                    txtFrom.Text = c.FullName
                Else
                    txtTo.Text = c.FullName
                End If
                txtCompQuery.Text = c.CompanyName
            Else
                txtCompQuery.Text = ""
            End If
        End If

        ' Releases the contact and the collection, closes the progress window, and marks the form
        ' open before showing it on top.
        ComObject.ComRelease(c, True)
        c = Nothing
        ComObject.ComRelease(i, True)
        i = Nothing
        p.Close( )
        mFormOpen = True
        MakeTopWindow( )
        Me.Show()
    End Sub

    ''' <summary>
    ''' Copies the mail to the public folder and inserts an email row linking the copy and the
    ''' original. New mail is stamped with the row id.
    ''' </summary>
    Protected Overrides Sub Track( )
        Dim dtmWhen As Date
        Dim strSql As String
        Dim iMailId As Integer
        Dim objNewMail As IFOutlook.Mail

        ' Figure out which date to use
        Select Case mMailType
            ' New mail uses today's date, received mail its received time, and sent mail its sent
            ' time.
            Case OutlookAddin.enmMailType.mtNew
                dtmWhen = Now.Date
            Case OutlookAddin.enmMailType.mtReceived
                dtmWhen = mMail.ReceivedTime
            Case OutlookAddin.enmMailType.mtSent
                dtmWhen = mMail.SentOn
        End Select

        ' Make a copy of the e-mail and move it to public folders
        objNewMail = mMail.Copy( )
        ' The copy is renamed and moved, then the moved item is saved. Its EntryID is stored
        ' alongside the original's.
        objNewMail.Subject = objNewMail.Subject & "(copy)"
        Dim objTempMail As IFOutlook.Mail
        objTempMail = objNewMail.Move(OutlookAddin.OlPublicMailFolder)
        objTempMail.Save( )

        ' SQL insert statement
        strSql = "INSERT INTO email (comp_id, "
        ' The proj_id column and its value are both added only when a project is set, so the
        ' column and value lists stay aligned.
        If mProjId <> 0 Then
            strSql = strSql & "proj_id, "
        End If
        ' The incoming value is the Boolean text from comparing the mail type with the received
        ' type.
        strSql = strSql & "subject, sender, recipient, mail_date, incoming, entryid, orig_entryid) VALUES (" & CStr(mCompId)
        If mProjId <> 0 Then
            strSql = strSql & ", " & CStr(mProjId)
        End If
        strSql = strSql & ", '" & _
            Database.ConvertString(txtSubject.Text, "") & "', '" & _
            Database.ConvertString(txtFrom.Text, "") & "', '" & _
            Database.ConvertString(txtTo.Text, "") & "', '" & _
            CStr(dtmWhen) & "', " & _
            (mMailType = OutlookAddin.enmMailType.mtReceived).ToString & ", '" & _
            objTempMail.EntryID & "', '" & _
            mMail.EntryID & "')"


        ' Release ojects for the copy we just made
        ComObject.ComRelease(objNewMail, True)
        objNewMail = Nothing
        ComObject.ComRelease(objTempMail, True)
        objTempMail = Nothing

        ' Do sql actions
        Addin.IfDb.Execute(strSql)
        ' The id of the inserted row is read immediately after the insert.
        iMailId = Addin.IfDb.GetLastIdentity( )

        ' Only new mail is stamped. The single number saved has no dash, so Init will not read it
        ' as a project pair.
        If mMailType = OutlookAddin.enmMailType.mtNew Then
            ' Attach the mail item to the element record
            mMail.Mileage = CStr(iMailId)
            mMail.Save( )
        End If

        ' Cleanup
        Cleanup( )
        ' The add-in refresh runs after this form's cleanup.
        OutlookAddin.Refresh( )
    End Sub

    ''' <summary>
    ''' Adds nothing to the base cleanup.
    ''' </summary>
    Public Overrides Sub Cleanup( )
        MyBase.Cleanup( )
    End Sub
End Class

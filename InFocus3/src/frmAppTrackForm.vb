Option Strict Off
Option Explicit On

''' <summary>
''' Collects tracking details for an Outlook appointment and stores them as a database row. Init
''' fills the fields from the Outlook user, the linked contact and the appointment. If the
''' appointment carries a stored id pair, Init tracks at once without showing the form; otherwise it
''' shows the form. Track files a copy in the public calendar, inserts the row, then cleans up and
''' refreshes the add-in.
''' </summary>
Friend Class frmAppTrackForm
	Inherits frmItemTrackForm
	
	Private mAppType As OutlookAddin.enmAppType
	Private mAppointment As IFOutlook.Appointment
	Private mLink As IFOutlook.Contact
	
	Public Sub New(ByRef a As IFOutlook.Appointment, ByVal at As OutlookAddin.enmAppType)
		MyBase.New()
		InitializeComponent()
		mAppointment = a
		mAppType = at
	End Sub
	
	Public Property LinkItem() As IFOutlook.Contact
		Get
			Return mLink
		End Get
		Set(ByVal Value As IFOutlook.Contact)
			mLink = Value
		End Set
	End Property
	
	Public Overrides Sub Init()
		If mFormOpen Then Exit Sub
		If OutlookAddin.OlApp.Version = IFOffice.enmVersion.Office2003 Then Me.Icon = New Icon(GetType(frmMailTrackForm).Assembly.GetManifestResourceStream("InFocus3.app2003.ico"))
		
		txtCreator.Text = OutlookAddin.OlUser.Name
		If Not mLink Is Nothing Then
			txtContact.Text = mLink.FullName
		Else
			txtContact.Text = ""
		End If
		txtSubject.Text = mAppointment.Subject
		
		' Mileage is read as a project-company id pair. For example, "12-7" gives mProjId 12 and
		' mCompId 7 and tracks immediately, while a value with any other number of dash-separated
		' parts falls through to the normal form.
		If mAppointment.Mileage <> "" Then
			Dim ids() As String = Split(mAppointment.Mileage, "-")
			If ids.Length = 2 Then
				mAppointment.Mileage = ""
				mProjId = Convert.ToInt32(ids(0))
				mCompId = Convert.ToInt32(ids(1))
				Track()
				Exit Sub
			End If
		End If
		
		If Not LinkItem Is Nothing Then
			txtCompQuery.Text = mLink.CompanyName
		End If
		
		mFormOpen = True
		Call MakeTopWindow()
		Me.Show()
	End Sub
	
	Protected Overrides Sub Track()
		Dim dtEnd As Date
		Dim dtStart As Date = mAppointment.Start
		dtEnd = mAppointment._End
		
		Dim apCopy As IFOutlook.Appointment = mAppointment.Copy()
		apCopy.Subject = apCopy.Subject & "(copy)"
		apCopy.Save()
		Dim apMoved As IFOutlook.Appointment = apCopy.Move(OutlookAddin.OlPublicCalendarFolder)
		
		Dim strTemp As String = "INSERT INTO appointment (comp_id, "
		' Under Option Strict Off a nonzero mProjId counts as True, so the proj_id column and its
		' value are added only when a project id is set.
		If mProjId Then strTemp = strTemp & "proj_id, "
		strTemp = strTemp & _
		   "subject, creator, contact, start_date, end_date, entryid, orig_entryid) VALUES (" & _
		   mCompId
		If mProjId Then strTemp = strTemp & ", " & mProjId
		strTemp = strTemp & _
		   ", '" & Database.ConvertString(txtSubject.Text, "") & _
		   "', '" & Database.ConvertString(txtCreator.Text, "") & _
		   "', '" & Database.ConvertString(txtContact.Text, "") & _
		   "', '" & dtStart & _
		   "', '" & dtEnd & _
		   "', '" & apMoved.EntryID & _
		   "', '" & mAppointment.EntryID & "')"
		
		' Both entry ids are already in the SQL text, so the COM copies can be released before the
		' insert runs.
		ComObject.ComRelease(apCopy, True)
		apCopy = Nothing
		ComObject.ComRelease(apMoved, True)
		apMoved = Nothing
		
		Call Addin.IfDb.Execute(strTemp)
		
		Me.Cleanup() 'call last cleanup
		OutlookAddin.Refresh()
	End Sub
	
	Public Overrides Sub Cleanup()
		MyBase.Cleanup()
	End Sub
End Class

Imports System.Runtime.InteropServices
Imports System.Threading

<GuidAttribute("7E08FE7D-21AB-4D46-A7B3-1B9232488BFD"), _
ProgIdAttribute("InFocus3.Addin")> _
Public NotInheritable Class Addin
    Implements Extensibility.IDTExtensibility2

#Region "Public variables"
    Friend Shared IfLicenseCount As Integer
    Friend Shared IfInTrialPeriod As Boolean
    Friend Shared IfDaysLeft As Integer
    Friend Shared IfContactsEntry As String
    Friend Shared IfContactsStore As String
    Friend Shared IfDir As String 'The directory for InFocus
    Friend Shared IfTemplatesLoc As String 'The location for the templates
    Friend Shared IfVersion As String 'The version of this addin
#End Region


#Region "Private Variables"
    'The addin databases
    Friend Shared IfDb As AddinDatabase

    'Locations for different databases
    Friend Shared IfDbLoc As String ' Addin database

    'Regitration informaiton
    Friend Shared IfRegCompany As String 'The company that is registered on Windows
    Friend Shared IfDbCompany As String ' The company stored in the database

    Friend Const IfTrialDays As Integer = 15 ' The number of days until the trial expires

    Friend Shared IfKey As RegSettings
#End Region

#Region "Forms"
    'The about form
    Friend Shared aboutForm As frmAbout
#End Region

    Public Sub New()
    End Sub

#Region "Office addins"
    'The Outlook, Word and Excel addins
    Private Shared OlAddin As OutlookAddin
    Private Shared WdAddin As WordAddin
    Private Shared ExAddin As ExcelAddin
    Private Shared IFApp As IFOffice.Application
#End Region

#Region "IDTExtensibility2 Members"

    Private Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub
    Private Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub
    Private Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
    End Sub
    Private Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        ' Get a reference to the application. This can be
        ' Outlook, Word or Excel
        IFApp = IFOffice.Application.FromObject(application)
    End Sub
    Private Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        ' Actual startup code here
        Try
            'Alter the main FPU to run with .NET
            FixFPU()
            ' Set the application to be single-threaded
            If Thread.CurrentThread.ApartmentState <> ApartmentState.STA Then Thread.CurrentThread.ApartmentState = ApartmentState.STA
            Debug.AutoFlush = True

            ' The steps below must run in this order. Open reads IfDbLoc, CheckLicenses reads
            ' IfInTrialPeriod, and GetLicenseCount reads IfRegCompany, which SettingsRefresh sets.
            IfKey = New RegSettings("Software\Dynamic Solutions\InFocus")
            ' Fill the registry-settings first
            IfDbLoc = IfKey.GetString("Database")

            Dim ifDR As OleDb.OleDbDataReader
            Try
                ' If the database cannot be opened, the add-in quits silently and no Office
                ' integration starts. Other errors go to the outer handler.
                IfDb = AddinDatabase.Open()
            Catch err As OleDb.OleDbException
                'Database invalid
                Exit Sub
            End Try

            'Load database registration data
            ifDR = IfDb.Query("SELECT storeid FROM setupdata WHERE folder='company'")
            ' With no company row, IfDbCompany is empty, which the license code treats as
            ' unregistered.
            If ifDR.HasRows Then
                ifDR.Read()
                IfDbCompany = ifDR.GetString(0)
            Else
                IfDbCompany = ""
            End If
            ifDR.Close()

            ' Check if we are in trial period
            CheckTrialPeriod()

            ' Read frequently used data
            SettingsRefresh()

            ' Check the licenses' validity
            If Not CheckLicenses() Then
                ' Returning here leaves the Outlook, Word and Excel add-ins unstarted.
                Exit Sub ' Licenses expired, shutdown InFocus
            End If

            ' Start the addins
            Select Case IFApp.Type
                Case IFOffice.Application.enmType.Outlook
                    OlAddin = New OutlookAddin(CType(IFApp, IFOutlook.Application))
                Case IFOffice.Application.enmType.Word
                    WdAddin = New WordAddin(CType(IFApp, IFWord.Application))
                Case IFOffice.Application.enmType.Excel
                    ExAddin = New ExcelAddin(CType(IFApp, IFExcel.Application))
            End Select

        Catch ex As Exception
            ' An error before the Select leaves every add-in unstarted.
            MessageBox.Show(ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Determines if we are in a trial period
    Private Shared Sub CheckTrialPeriod()
        Dim trialStart As DateTime
        Dim IfDgR As OleDb.OleDbDataReader

        ' A trial is assumed unless the 'notes' row is missing. Column 1 holds the encoded start
        ' date.
        IfInTrialPeriod = True
        IfDgR = IfDb.Query("SELECT * FROM setupdata WHERE folder = 'notes'")
        If IfDgR.HasRows Then
            IfDgR.Read()
            trialStart = Encryption.DecodeDate(IfDgR.GetString(1))
        Else
            IfInTrialPeriod = False
        End If
        IfDgR.Close()

        If IfInTrialPeriod Then
            ' Days left is 15 minus the whole days elapsed. For example, a start 4 days ago gives
            ' 11. A start date in the future gives more than 15, and 15 or more elapsed days give
            ' 0 or less. Both of those end the trial.
            IfDaysLeft = IfTrialDays - Now.Subtract(trialStart).Days
            If IfDaysLeft > IfTrialDays Then
                IfInTrialPeriod = False
            End If
            If IfDaysLeft <= 0 Then
                IfInTrialPeriod = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the add-in must not start. During a trial it always returns True, though
    ''' the license count is still read.
    ''' </summary>
    Friend Shared Function CheckLicenses() As Boolean
        IfLicenseCount = GetLicenseCount()

        If Not IfInTrialPeriod Then
            'We are not in a trial period
            Dim msg As String

            ' With no trial and no valid key, the wording only depends on whether the database has
            ' a registered company.
            If IfLicenseCount = 0 Then
                'No valid licenses, we must know why
                If IfDbCompany = "" Then
                    'Unregistered version
                    msg = "Your trial period has expired. You must register InFocus to continue using it. Would you like to enter an upgrade key? Choosing no will shut InFocus down."
                Else
                    'Registered version, but wrong license
                    msg = "Your trial period has expired, or your registration information is incorrect. You must register InFocus to continue using it. Would you like to enter an upgrade key? Choosing no will shut InFocus down."
                End If
                If MessageBox.Show(msg, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    ' Display the upgrade dialog
                    Dim upgradeForm As New frmUpgrade()

                    ' Any result other than Cancel falls through to Return True.
                    If upgradeForm.ShowDialog() = DialogResult.Cancel Then Return False
                Else
                    ' Shut down the addin
                    Return False
                End If
            Else
                Dim userCount As Integer
                'A number of licenses
                Try
                    userCount = LDBUser.UserCount(IfDbLoc)
                Catch ex As LDBUser.Exception
                    MessageBox.Show(ex)
                    Return False
                End Try
                ' Uses >=, so 5 users on a 5-user registration still prompts. userCount is read
                ' once, before the loop. Declining or cancelling returns False.
                Do While userCount >= IfLicenseCount
                    msg = "There are currently " & userCount & " people using InFocus, but you have a " & IfLicenseCount & "-user registration. Would you like to ugrade? Choosing no will shut InFocus down."
                    If MessageBox.Show(msg, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                        ' Display the upgrade dialog
                        Dim upgradeForm As New frmUpgrade()

                        If upgradeForm.ShowDialog() = DialogResult.Cancel Then Return False
                    Else
                        ' Shut down the addin
                        Return False
                    End If
                Loop
            End If
        End If
        Return True
    End Function

    Private Shared Function GetLicenseCount() As Integer
        Dim paidCount As Integer = 0

        ' Formatting storeid to 7 digits makes text order match numeric order. For example, 2
        ' becomes "0000002" and sorts before 10, "0000010". The order matters because each key is
        ' checked against the running total.
        Dim ifDgR As OleDb.OleDbDataReader = IfDb.Query("SELECT * FROM setupdata WHERE folder LIKE 'key%' ORDER BY FORMAT(storeid,""0000000"")")

        ' When keys exist but the database has no company, the registry company is copied in and
        ' stored as the 'company' row.
        If ifDgR.HasRows And IfDbCompany = "" And IfRegCompany <> "" Then
            ' Fix an outstanding bug
            IfDbCompany = IfRegCompany
            IfDb.Execute("INSERT INTO setupdata (folder, storeid) VALUES ('company', '" & Replace(IfDbCompany, "'", "''") & "')")
        End If

        ' Without a company, no key is counted, so the result is 0.
        If IfDbCompany <> "" Then
            ' This database is officially registered, with its company equal to that
            ' of the company in the registry
            While ifDgR.Read()
                ' Column 2 holds the key. CheckKey gets the count so far, and its return value is
                ' added to the total.
                paidCount += Encryption.CheckKey(paidCount, ifDgR.GetString(2), IfDbCompany)
            End While
        End If
        ifDgR.Close()

        Return paidCount
    End Function

    Friend Shared Sub SettingsRefresh()
        'Refreshes settings important to all classes
        IfVersion = IfKey.GetString("Version")
        IfDir = IfKey.GetString("Directory")
        IfTemplatesLoc = IfKey.GetString("Templates")
        IfRegCompany = IfKey.GetString("Company")
        IfContactsEntry = IfKey.GetString("Contacts")
        IfContactsStore = IfKey.GetString("ContactsStore")
    End Sub

    ''' <summary>
    ''' The second Collect reclaims objects whose finalizers ran during WaitForPendingFinalizers.
    ''' The COM references are released before that.
    ''' </summary>
    Friend Shared Sub Cleanup()
        If Not aboutForm Is Nothing Then DisposeForm(CType(aboutForm, Form))
        aboutForm = Nothing ' DisposeForm clears only the converted copy

        If Not IfDb Is Nothing Then
            IfDb.Close()
            IfDb = Nothing
        End If
        ComObject.ReleaseRemaining()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

    ' This method should be used to dispose of a form
    Friend Shared Sub DisposeForm(ByRef form As Form)
        If Not form Is Nothing Then
            form.Dispose()
            form = Nothing
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The about form is created on first use to own the help window. IfDir must end with a path
    ''' separator, since the file name is appended directly.
    ''' </summary>
    Friend Shared Sub HelpClicked()
        If aboutForm Is Nothing Then
            aboutForm = New frmAbout()
        End If
        ' Basically redirect this stuff to the about form
        Help.ShowHelp(aboutForm, IfDir & "InFocus3.chm")
    End Sub

    ' The C++ compiler sets default FPU exception masks based on the default C runtime masks
    ' We need the same ourselves
    Private Const _MCW_EW As Integer = &H8001F
    Private Const _EM_INVALID As Integer = &H10

    Private Sub FixFPU()
        _controlfp(_MCW_EW, _EM_INVALID)
    End Sub

    Private Declare Function _controlfp Lib "msvcrt.dll" (ByVal IN_New As Int32, ByVal IN_Mask As Int32) As Int32

End Class

#Region "Addin Database"
Friend Class AddinDatabase
    Inherits Database

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Throws OleDbException when the Jet file cannot be opened. IfDbLoc must be set first.
    ''' </summary>
    Public Shared Function Open() As AddinDatabase
        ' Open a new database
        Dim db As New AddinDatabase

        'Open the connection
        db.mConnection = New OleDb.OleDbConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Data Source=""" & Addin.IfDbLoc & """")
        db.mCommand = New OleDb.OleDbCommand
        db.mCommand.Connection = db.mConnection
        db.mCommand.Connection.Open()

        Return db
    End Function

    ''' <summary>
    ''' The new identity is read right after the insert on the same connection, before anything else
    ''' runs.
    ''' </summary>
    Public Function AddCompany(ByRef name As String) As Integer
        ' Adds a company with name to the database
        Execute("INSERT INTO company (name) VALUES ('" & ConvertString(name) & "')")
        AddCompany = Addin.IfDb.GetLastIdentity()
        If OutlookAddin.IfCmbBarCompany IsNot Nothing Then OutlookAddin.FillCompanies() ' Outlook's list; Word and Excel have none
    End Function

    Public Sub DeleteProject(ByVal id As Integer)
        ' First, delete this project
        Execute("DELETE FROM project WHERE proj_id = " & id)

        ' Finally, delete all items associated with this project
        Execute("DELETE FROM appointment WHERE proj_id = " & id)
        Execute("DELETE FROM email WHERE proj_id = " & id)
        Execute("DELETE FROM notitie WHERE proj_id = " & id)
        Execute("DELETE FROM document WHERE proj_id = " & id)
        Execute("DELETE FROM task WHERE proj_id = " & id)
    End Sub

    ''' <summary>
    ''' The ids are collected and the reader is closed before any delete runs. Every company with
    ''' this name is removed, duplicates included.
    ''' </summary>
    Public Sub DeleteCompany(ByRef name As String)
        ' Deletes the company and all elements attached to it
        Dim compId As Integer
        Dim dr As OleDb.OleDbDataReader
        dr = Me.Query("SELECT comp_id FROM company WHERE name = '" & ConvertString(name) & "'")
        Dim compIds As New Collection
        While dr.Read()
            compIds.Add(dr.GetInt32(0))
        End While
        dr.Close()

        ' All items attached to this company must be deleted, in the following order
        For Each compId In compIds
            Execute("DELETE FROM email WHERE comp_id = " & compId)
            Execute("DELETE FROM task WHERE comp_id = " & compId)
            Execute("DELETE FROM appointment WHERE comp_id = " & compId)
            Execute("DELETE FROM notitie WHERE comp_id = " & compId)
            Execute("DELETE FROM document WHERE comp_id = " & compId)
        Next compId

        ' Finally, delete the company
        Execute("DELETE FROM company WHERE name = '" & ConvertString(name) & "'")

        OutlookAddin.FillCompanies()
    End Sub

    ''' <summary>
    ''' If the company compBId has the name nameA, DeleteCompany will remove it and the items just
    ''' moved to it.
    ''' </summary>
    Public Sub MergeCompanies(ByRef nameA As String, ByRef nameB As String, ByRef compBId As Long)
        Dim compAId As Integer
        Dim dr As OleDb.OleDbDataReader
        dr = Me.Query("SELECT comp_id FROM company WHERE name = '" & ConvertString(nameA) & "'")
        Dim compAIds As New Collection
        While dr.Read()
            compAIds.Add(dr.GetInt32(0))
        End While
        dr.Close()

        ' All items attached to companyA should be attached to companyB
        For Each compAId In compAIds
            Execute("UPDATE email SET comp_id = " & compBId & " WHERE comp_id = " & compAId)
            Execute("UPDATE task SET comp_id = " & compBId & " WHERE comp_id = " & compAId)
            Execute("UPDATE appointment SET comp_id = " & compBId & " WHERE comp_id = " & compAId)
            Execute("UPDATE notitie SET comp_id = " & compBId & " WHERE comp_id = " & compAId)
            Execute("UPDATE document SET comp_id = " & compBId & " WHERE comp_id = " & compAId)
        Next compAId

        ' Finally, delete companyA
        DeleteCompany(nameA)

        OutlookAddin.FillCompanies()
    End Sub

    ''' <summary>
    ''' Every company with oldName is renamed. If newName already exists, duplicate names result.
    ''' </summary>
    Public Sub RenameCompany(ByRef oldName As String, ByRef newName As String)
        Execute("UPDATE company SET name = '" & ConvertString(newName) & "' WHERE name = '" & ConvertString(oldName) & "'")

        OutlookAddin.FillCompanies()
    End Sub

    ''' <summary>
    ''' Apostrophes are doubled for the SQL literal. Returns True when at least one row matches.
    ''' </summary>
    Public Function TrackedMail(ByRef entryId As String) As Boolean
        Dim ifData As OleDb.OleDbDataReader
        ' Check if InFocus is tracking this particular item
        ifData = Query("SELECT COUNT(*) FROM email WHERE orig_entryid = '" & Replace(entryId, "'", "''") & "'")
        ifData.Read()
        Dim tracked As Boolean = (ifData.GetInt32(0) > 0)
        ifData.Close()
        Return tracked
    End Function

    Public Function TrackedApp(ByRef entryId As String) As Boolean
        Dim ifData As OleDb.OleDbDataReader
        'Check if InFocus is tracking this particular item
        ifData = Query("SELECT COUNT(*) FROM appointment WHERE orig_entryid = '" & Replace(entryId, "'", "''") & "'")
        ifData.Read()
        Dim tracked As Boolean = (ifData.GetInt32(0) > 0)
        ifData.Close()
        Return tracked
    End Function

    Public Function TrackedTask(ByRef entryId As String) As Boolean
        Dim ifData As OleDb.OleDbDataReader
        ' Check if InFocus is tracking this particular item
        ifData = Query("SELECT COUNT(*) FROM task WHERE orig_entryid = '" & Replace(entryId, "'", "''") & "'")
        ifData.Read()
        Dim tracked As Boolean = (ifData.GetInt32(0) > 0)
        ifData.Close()
        Return tracked
    End Function

    ''' <summary>
    ''' Reuses the shared command, so its previous CommandText is overwritten.
    ''' </summary>
    Public Function GetRecordCount(ByVal tableName As String) As Integer
        mCommand.CommandText = "SELECT COUNT(*) FROM " & ConvertString(tableName)
        GetRecordCount = mCommand.ExecuteScalar()
    End Function

    Public Function GetProjectCount() As Integer
        GetProjectCount = GetRecordCount("project")
    End Function

    Public Function GetDocumentCount() As Integer
        GetDocumentCount = GetRecordCount("document")
    End Function

End Class
#End Region

Option Strict On
Option Explicit On

Imports System.IO

'''<summary>
'''  Represents the Microsoft Access Jet Database Engine's user interface (MSLDBUSR.DLL).
'''</summary>
''' <remarks>
'''  This class has members for retrieving an array of user names for a given database.
'''  Most of the functionality of this class is in the aptly named AllUsers method.
'''</remarks>
Friend Class LDBUser
    ''' <summary>
    ''' A Declare without Ansi, Unicode or Auto marshals strings as ANSI.
    ''' </summary>
    Private Declare Function LDBUser_GetUsers Lib "MSLDBUSR.DLL" ( _
        ByVal lpszUserBuffer() As String, _
        ByRef lpszFilename As String, _
        ByVal nOptions As Options _
    ) As Integer

        Private Declare Function LDBUser_GetError Lib "MSLDBUSR.DLL" ( _
            ByVal nErrorNo As Long _
        ) As String

    ''' <remarks>
    '''  This method populates a collection with a list of usernames for the given database.
    '''</remarks>
        Public Shared Function AllUsers(ByVal path As String) As Collection
            Dim memCollection As New Collection
            ' The file check happens once, before the call. After a missing file throws, exists is
            ' always True, so the -14 branch below always applies.
            Dim exists As Boolean = File.Exists(path)
            Dim index As Integer
            Dim count As Integer
            ' A two-element array (indices 0 and 1) that the DLL fills with user names.
            Dim result(1) As String

            ' Make sure we actually have a database!
            If Not exists Then
                Throw New Exception("Database not found")
            End If
            ' Call the Jet Database User Interface to retrieve the count and array of users.
            count = LDBUser_GetUsers(result, path, Options.AllUsers)

            ' NOTE: JET will sometimes readonly n  index and name that were originally written 
            ' NOTE: in (Unicode) Basic into the registry.
            ' NOTE: If this happens, JET expects the old (legacy) C VB strings to be written
            ' NOTE: in the registry, and it returns the error code -14; disregard this error
            ' NOTE: if we know that the file has a valid UNC path.
            If exists And (count = -14) Then
                ' Error -14 is treated as zero users, so the collection comes back empty instead
                ' of throwing.
                count = 0
            End If
            If count < 0 Then
                ' Any other negative count is an error code. The nested Exception turns it into
                ' the DLL's message text.
                Throw New Exception(count)
            End If

            ' Populate the collection that we're returning.
            For index = 0 To count - 1
                ' Collection is 1-based, so result(0) becomes item 1.
                memCollection.Add(result(index))
            Next
            Return memCollection
        End Function

        Public Shared Function UserCount(ByVal path As String) As Integer
            Dim exists As Boolean = File.Exists(path)
            Dim count As Integer

            ' Make sure we actually have a database!
            If Not exists Then
                Throw New Exception("Database not found")
            End If

            ' Call the Jet Database User Interface to retrieve the count only
            count = LDBUser_GetUsers(Nothing, path, Options.CountOnly)

            ' NOTE: JET will sometimes readonly n  index and name that were originally written 
            ' NOTE: in (Unicode) Basic into the registry.
            ' NOTE: If this happens, JET expects the old (legacy) C VB strings to be written
            ' NOTE: in the registry, and it returns the error code -14; disregard this error
            ' NOTE: if we know that the file has a valid UNC path.
            If exists And (count = -14) Then
                count = 0
            End If
            If count < 0 Then
                Throw New Exception(count)
            End If
            Return count
        End Function

        ''' <summary>
        ''' Each value is a separate bit, so options can be combined with Or, e.g. AllUsers Or
        ''' CountOnly = 9.
        ''' </summary>
        Friend Enum Options As Integer
            ' return all users on the entire network
            AllUsers = CInt(&H1)
            ' return only logged on users (used for NT only)
            LoggedOnUsers = CInt(&H2)
            CorruptUsers = CInt(&H4)
            ' return only the number of users
            CountOnly = CInt(&H8)
        End Enum

        ''' <summary>
        ''' Inside LDBUser this nested type hides System.Exception, so every "New Exception" here
        ''' creates this type.
        ''' </summary>
        Friend Class Exception
            Inherits ApplicationException
            Public Sub New(ByVal code As Integer)
                MyBase.New(LDBUser.LDBUser_GetError(code))
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
        End Class

End Class

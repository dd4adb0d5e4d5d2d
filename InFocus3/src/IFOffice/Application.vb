Option Explicit On
Imports Microsoft
Imports System
Imports Microsoft.Win32

Namespace IFOffice
    Public Class Application
        Inherits ComObject
        ''' <summary>
        ''' Set once in the constructor from the host's Version string.
        ''' </summary>
        Private mVersion As enmVersion

        Enum enmType
            Outlook
            Word
            Excel
        End Enum

        ''' <summary>
        ''' Sets mVersion from the first two characters of the host's Version string.
        ''' </summary>
        Protected Sub New(ByVal app As Object)
            MyBase.New(app, False)
            ' A leading "1" then a "0" maps to OfficeXP and a "1" to Office2003. Any other second
            ' character leaves mVersion at its default.
            If mObject.Version.Substring(0, 1) = "1" Then
                Select Case mObject.Version.Substring(1, 1)
                    Case "0" : mVersion = enmVersion.OfficeXP
                    Case "1" : mVersion = enmVersion.Office2003
                End Select
            Else
                ' Any first character other than "1" maps to Office2000.
                mVersion = enmVersion.Office2000
            End If
        End Sub

        Public ReadOnly Property Version() As enmVersion
            Get
                Version = mVersion
            End Get
        End Property

        ''' <summary>
        ''' Picks the wrapper class by the late-bound Name of the host. An unknown name, or any
        ''' exception, returns Nothing.
        ''' </summary>
        Public Shared Function FromObject(ByVal app As Object) As Application
            Try
                Select Case app.Name
                    Case "Outlook" : FromObject = New InFocus3.IFOutlook.Application(app)
                    Case "Microsoft Word" : FromObject = New InFocus3.IFWord.Application(app)
                    Case "Microsoft Excel" : FromObject = New InFocus3.IFExcel.Application(app)
                End Select
            Catch ex As Exception
                'Don't throw 
            End Try
        End Function

        Public ReadOnly Property Type() As enmType
            Get
                ' An unrecognised name returns the enum's default, Outlook.
                Select Case mObject.Name
                    Case "Outlook" : Return enmType.Outlook
                    Case "Microsoft Word" : Return enmType.Word
                    Case "Microsoft Excel" : Return enmType.Excel
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Releases each COM add-in wrapper while walking the host's COMAddIns collection.
        ''' </summary>
        Public Sub ReleaseComAddins()
            Dim objAddin As Office.COMAddIn
            For Each objAddin In mObject.COMAddIns
                ComRelease(objAddin)
                objAddin = Nothing
            Next
        End Sub
    End Class
End Namespace

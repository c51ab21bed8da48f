Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Runs SELBETO.exe's own Main with the given arguments in a fresh application domain (My.Application
''' runs once per domain). Every message box is read and answered, and a progress window can be
''' cancelled, from a timer that ticks in the program's own message loops.
''' </summary>
Public Class ProgramRun
    Inherits MarshalByRefObject

    Private ReadOnly messages As New List(Of String)
    Private cancelBatch As Boolean

    Public Shared Function Start(ByVal cancel As Boolean, ByVal ParamArray args() As String) As String()
        Dim domain As AppDomain = AppDomain.CreateDomain("SELBETO", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Dim run As ProgramRun = CType(domain.CreateInstanceAndUnwrap(GetType(ProgramRun).Assembly.FullName, GetType(ProgramRun).FullName), ProgramRun)
            Return run.Run(cancel, args)
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    Public Function Run(ByVal cancel As Boolean, ByVal args() As String) As String()
        cancelBatch = cancel
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
        AppDomain.CurrentDomain.ExecuteAssembly(GetType(frmVIES).Assembly.Location, args)
        timer.Stop()
        Return messages.ToArray()
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If form.GetType().Name = "MessageBoxForm" Then
                messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
                form.Close()
            ElseIf cancelBatch AndAlso TypeOf form Is frmProgress Then
                CType(form, frmProgress).btnCancel.PerformClick()
            End If
        Next
    End Sub
End Class

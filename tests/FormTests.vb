Imports System.Reflection
Imports AdminReport

''' <summary>
''' What the tests that drive the programs' windows share: a data folder of their own (with the
''' SQL Server stand-in started, and its server settings when asked), and a driver that answers
''' each message box (Yes where it asks), records its text, and runs the step registered for each
''' dialog that opens until the step says it is done.
''' </summary>
Public MustInherit Class FormTests
    Implements IDisposable

    Protected ReadOnly root As String
    Protected ReadOnly messages As New List(Of String)
    Protected ReadOnly handlers As New Dictionary(Of Type, Func(Of Form, Boolean))
    Protected ReadOnly opened As New List(Of Type)
    Protected ReadOnly failures As New List(Of Exception)
    Protected ReadOnly handled As New HashSet(Of Form)
    Private WithEvents driver As New Timer With {.Interval = 50}
    Private busy As Boolean
    Private ReadOnly savedDataPath As String

    Protected Sub New(name As String, withServerSettings As Boolean)
        Dim sqlFolder As String = SqlStandIn.EnsureStarted()
        savedDataPath = AppCommon.AppDataPath
        root = Path.Combine(Path.GetTempPath(), name & "-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "ARKSPSettings"))
        If withServerSettings Then File.Copy(Path.Combine(sqlFolder, "ARKSPSettings", "ServerSettings.xml"), Path.Combine(root, "ARKSPSettings", "ServerSettings.xml"))
        AppCommon.AppDataPath = root
        driver.Start()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        driver.Stop()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        AppCommon.AppDataPath = savedDataPath
        Try
            Directory.Delete(root, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>True runs each step from the message loop, so that the ticks go on while a dialog it opens is up.</summary>
    Protected Overridable ReadOnly Property StepsFromTheMessageLoop() As Boolean
        Get
            Return False
        End Get
    End Property

    Private Sub Drive(sender As Object, e As EventArgs) Handles driver.Tick
        If busy Then Return
        busy = True
        Try
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.GetType().Name = "MessageBoxForm" Then
                    If handled.Add(f) Then
                        messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                        f.DialogResult = If(f.Controls.OfType(Of Button).Any(Function(b) b.DialogResult = DialogResult.Yes OrElse b.Text.Replace("&", "") = "Yes"), DialogResult.Yes, DialogResult.OK)
                    End If
                ElseIf f.Visible AndAlso handlers.ContainsKey(f.GetType()) AndAlso handled.Add(f) Then
                    If Not opened.Contains(f.GetType()) Then opened.Add(f.GetType())
                    If StepsFromTheMessageLoop Then
                        f.BeginInvoke(New MethodInvoker(Sub() RunStep(f)))
                    Else
                        RunStep(f)
                    End If
                End If
            Next
        Finally
            busy = False
        End Try
    End Sub

    Private Sub RunStep(f As Form)
        Try
            If Not handlers(f.GetType())(f) Then handled.Remove(f)
        Catch ex As Exception
            failures.Add(ex)
            f.Close()
        End Try
    End Sub

    ''' <summary>A step that runs once when a dialog of the type opens.</summary>
    Protected Sub OnOpen(formType As Type, steps As Action(Of Form))
        handlers(formType) = Function(f As Form)
                                 steps(f)
                                 Return True
                             End Function
    End Sub

    Protected Shared Sub Pump(Optional times As Integer = 20)
        For i As Integer = 1 To times
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
    End Sub

    ''' <summary>A control or field of a form or page by its name in the code (WithEvents fields are properties).</summary>
    Protected Shared Function Find(Of T)(owner As Object, name As String) As T
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim prop = owner.GetType().GetProperty(name, flags)
        Return CType(If(prop IsNot Nothing, prop.GetValue(owner), owner.GetType().GetField(name, flags).GetValue(owner)), T)
    End Function

    ''' <summary>The node of a tree, at any depth, with the text.</summary>
    Protected Shared Function FindNode(nodes As TreeNodeCollection, text As String) As TreeNode
        For Each n As TreeNode In nodes
            If n.Text = text Then Return n
            Dim found As TreeNode = FindNode(n.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

End Class

Imports System.Reflection
Imports System.Linq

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts the program's forms in a scratch folder and reaches their private members.</summary>
Module Harness
    Friend ReadOnly WorkDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "zalbetra-tests")).FullName

    ''' <summary>frmMain as Module1.Main opens it, its Load run, in a scratch start directory.</summary>
    Friend Function OpenMain() As ZalbeTra.frmMain
        ChDir(WorkDir)
        Dim frm As New ZalbeTra.frmMain()
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Friend Function CallPrivate(ByVal obj As Object, ByVal strName As String, ParamArray args() As Object) As Object
        Dim m As MethodInfo = obj.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Return m.Invoke(obj, args)
    End Function

    Friend Function GetPrivate(ByVal obj As Object, ByVal strName As String) As Object
        Dim f As FieldInfo = obj.GetType().GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance)
        If f IsNot Nothing Then Return f.GetValue(obj)
        Return obj.GetType().GetProperty(strName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(obj)
    End Function
End Module

''' <summary>
''' Answers the modal dialogs that the code under test opens, as a user would: a file dialog gets
''' the next queued file name and its OK button (Cancel when none is left), a message box is
''' closed and its text kept.
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable

    Private WithEvents m_tmrAnswer As New Timer With {.Interval = 100, .Enabled = True}
    Friend ReadOnly FileNames As New Queue(Of String)
    Friend ReadOnly Messages As New List(Of String)
    Private ReadOnly m_intTicks As New Dictionary(Of Form, Integer)

    Public Sub New(ParamArray strFileNames() As String)
        For Each strFile As String In strFileNames
            FileNames.Enqueue(strFile)
        Next
    End Sub

    Private Sub m_tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_tmrAnswer.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
            Select Case frm.GetType().Name
                Case "MessageBoxForm"
                    Messages.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                    frm.Close()
                Case "DialogForm"
                    ' Mono's file dialog makes thumbnails of the folder's images on another thread,
                    ' and an answer given while it does so can deadlock; a user takes longer.
                    m_intTicks(frm) = If(m_intTicks.ContainsKey(frm), m_intTicks(frm), 0) + 1
                    If m_intTicks(frm) < 10 Then Continue For
                    m_intTicks.Remove(frm)
                    Dim controls As List(Of Control) = frm.Controls.Cast(Of Control).ToList()
                    If FileNames.Count = 0 Then
                        controls.OfType(Of Button).First(Function(b) b.Text = "Cancel").PerformClick()
                    Else
                        controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileNames.Dequeue()
                        controls.OfType(Of Button).First(Function(b) b.Text = "Open" Or b.Text = "Save").PerformClick()
                    End If
            End Select
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tmrAnswer.Dispose()
    End Sub
End Class

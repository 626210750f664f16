Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts the program's forms in a scratch folder and reaches their private members.</summary>
Module Harness
    Friend ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "zalbetra-tests")

    ''' <summary>frmMain as Module1.Main opens it, its Load run, in a scratch start directory.</summary>
    Friend Function OpenMain() As ZalbeTra.frmMain
        Directory.CreateDirectory(WorkDir)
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

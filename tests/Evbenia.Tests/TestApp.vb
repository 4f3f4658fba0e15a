Imports System.Reflection
Imports System.Runtime.Serialization
Imports Evbenia

''' <summary>
''' Builds the main window behind the licence check, as the program would after a granted licence:
''' the form's own constructor (which refuses) is skipped, Form's constructor runs, the field
''' initialiser runs, then InitializeComponent, and Load is wired as the constructor wires it.
''' </summary>
Public Module TestApp

    Private mForm As frmMain

    ''' <summary>The main window, shown under Xvfb; built once and shared by the tests.</summary>
    Public Function MainForm() As frmMain
        If mForm Is Nothing OrElse mForm.IsDisposed Then
            Dim f As frmMain = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
            GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(f, Nothing)
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
            GetType(frmMain).GetProperty("DManager", flags).SetValue(f, New NovoDrawingManager, Nothing)
            GetType(frmMain).GetMethod("InitializeComponent", flags).Invoke(f, Nothing)
            AddHandler f.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), f, "frmMain_Load"), EventHandler)
            mdGlobals.mainFrm = f
            f.argFileName = ""
            f.Show()
            Application.DoEvents()
            mForm = f
        End If
        Return mForm
    End Function

    ''' <summary>Reads a private or friend member of an object by name.</summary>
    Public Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p As PropertyInfo = target.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then Return p.GetValue(target, Nothing)
        Return target.GetType().GetField(name, flags).GetValue(target)
    End Function

    ''' <summary>Calls a private or friend method of an object by name, as its event handler would be called.</summary>
    Public Function CallMember(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Return target.GetType().GetMethod(name, flags).Invoke(target, args)
    End Function

End Module

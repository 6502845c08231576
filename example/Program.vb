' The host's part, kept short: it finds the CBoxBase classes in TORTERIOCBox.dll as the CBox host
' does, lists them, or runs one on the active drawing.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports TORTERIO.CBox

Module Program

    Function Main(args As String()) As Integer
        If args.Length >= 1 AndAlso args(0) = "list" Then
            ' Any second argument other than DE, in any case, selects en-US; only the thread's UI
            ' culture changes.
            If args.Length >= 2 Then Thread.CurrentThread.CurrentUICulture = New CultureInfo(If(args(1).ToUpper = "DE", "de-DE", "en-US"))
            For Each m As CBoxBase In Modules()
                Console.WriteLine(m.AcScriptItemGroupName & " | " & m.AcScriptItemName_DISPLAY & " | " & If(m.AcScriptItemEnabled, "enabled", "disabled") & " | " & m.GetType.Name)
            Next
            Return 0
        End If
        If args.Length >= 2 AndAlso args(0) = "run" Then
            ' Matching uses the exact class name, case-sensitive; Modules() builds fresh instances
            ' on each call.
            Dim m As CBoxBase = Modules().FirstOrDefault(Function(x) x.GetType.Name = args(1))
            If m Is Nothing Then
                Console.WriteLine("No module " & args(1))
                Return 2
            End If
            For Each arg As String In args.Skip(2)
                ' The limit of 2 keeps later equals signs in the value, so "A=x=y" sets A to
                ' "x=y".
                Dim parts As String() = arg.Split({"="c}, 2)
                Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(m)(parts(0))
                ' The value text is parsed invariantly by the property's own converter, so 0.5
                ' needs a dot.
                prop.SetValue(m, prop.Converter.ConvertFromInvariantString(parts(1)))
            Next
            Dim asm As Assembly = m.GetType.Assembly
            ' initAssembly receives the module assembly's folder before executeFunction runs.
            m.initAssembly(IO.Path.GetDirectoryName(asm.Location))
            Dim result As Boolean = m.executeFunction(Application.DocumentManager.MdiActiveDocument)
            Console.WriteLine(result)
            ' Exit code 0 is returned whatever executeFunction reported; only its printed value
            ' shows failure.
            Return 0
        End If
        Console.WriteLine("usage: CBoxExample list [DE|EN] | run <ModuleClass> [Property=Value ...]")
        Return 1
    End Function

    ''' <summary>Every CBoxBase class of the module assembly, created as the host does.</summary>
    Function Modules() As List(Of CBoxBase)
        Dim asm As Assembly = Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TORTERIOCBox.dll"))
        ' Only concrete subclasses are kept, ordered by name, each made through its parameterless
        ' constructor.
        Return asm.GetTypes.Where(Function(t) GetType(CBoxBase).IsAssignableFrom(t) AndAlso Not t.IsAbstract).
            OrderBy(Function(t) t.Name).Select(Function(t) CType(Activator.CreateInstance(t), CBoxBase)).ToList
    End Function

End Module

' Stand-in for the CAD host program: it opens a drawing, loads the plug-in, and runs the commands
' typed on standard input, one a line. Its command line is standard output.
Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Win32

Public Module Host
    Public Const DirectoriesKey As String = "SOFTWARE\Autodesk\AutoCAD\R20.1\ACAD-F000:409\AEC\Directories"
    Private ReadOnly m_commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_applications As New List(Of IExtensionApplication)

    ''' <summary>Host DRAWING PLUGIN.dll [DATADIR]: DATADIR is written as DataDir under the English key while the host runs.</summary>
    <STAThread>
    Public Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("Usage: Host DRAWING PLUGIN.dll [DATADIR]")
            Return 2
        End If
        If args.Length > 2 Then SetDataDir(args(2))
        Try
            OpenDrawing(args(0))
            LoadPlugin(args(1))
            Console.Write("Command: ")
            Dim line As String = Console.ReadLine()
            Do While line IsNot Nothing
                Execute(line)
                Console.Write("Command: ")
                line = Console.ReadLine()
            Loop
            Console.WriteLine()
            For Each app As IExtensionApplication In m_applications
                app.Terminate()
            Next
        Finally
            If args.Length > 2 Then SetDataDir(Nothing)
        End Try
        Return 0
    End Function

    ''' <summary>Writes the folder, ending in a separator as the installed host has it, or removes it for Nothing.</summary>
    Public Sub SetDataDir(folder As String)
        If folder Is Nothing Then
            Registry.LocalMachine.OpenSubKey(DirectoriesKey, True)?.DeleteValue("DataDir", False)
        Else
            folder = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Registry.SetValue("HKEY_LOCAL_MACHINE\" & DirectoriesKey, "DataDir", folder)
        End If
    End Sub

    Public Sub OpenDrawing(fileName As String)
        Core.Application.DocumentManager.MdiActiveDocument = New Document(fileName)
    End Sub

    ''' <summary>Registers the plug-in's CommandMethods and initializes its IExtensionApplication.</summary>
    Public Sub LoadPlugin(fileName As String)
        For Each type As Type In Assembly.LoadFrom(fileName).GetTypes()
            For Each method As MethodInfo In type.GetMethods()
                Dim command As CommandMethodAttribute = method.GetCustomAttribute(Of CommandMethodAttribute)()
                If command IsNot Nothing Then m_commands(command.GlobalName) = method
            Next
            If GetType(IExtensionApplication).IsAssignableFrom(type) AndAlso Not type.IsAbstract Then
                Dim app As IExtensionApplication = CType(Activator.CreateInstance(type), IExtensionApplication)
                app.Initialize()
                m_applications.Add(app)
            End If
        Next
    End Sub

    ''' <summary>Runs a command, then each string that it sent to the command line.</summary>
    Public Sub Execute(commandLine As String)
        Dim pending As Queue(Of String) = Core.Application.DocumentManager.MdiActiveDocument.Pending
        pending.Enqueue(commandLine)
        Do While pending.Count > 0
            Dim name As String = pending.Dequeue().Trim()
            Dim method As MethodInfo = Nothing
            If m_commands.TryGetValue(name, method) Then
                method.Invoke(If(method.IsStatic, Nothing, Activator.CreateInstance(method.DeclaringType)), Nothing)
            ElseIf name <> "" Then
                Console.WriteLine("Unknown command """ & name & """.")
            End If
        Loop
    End Sub

End Module

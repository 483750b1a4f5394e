' Stand-in for the CAD host's .NET API and COM interop: only the types and members that the
' plug-in's files use. The host program (Host.vb) fills them in.

Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>The host calls Initialize when it loads the plug-in and Terminate when it exits.</summary>
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    ''' <summary>Offers a method as a command under the given name.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Public ReadOnly Property GlobalName As String

        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>The drawing's database: the file it was read from.</summary>
    Public Class Database
        Public ReadOnly Property Filename As String

        Public Sub New(fileName As String)
            Me.Filename = fileName
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point2d
        Public ReadOnly X As Double
        Public ReadOnly Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.EditorInput

    Public Class Editor
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices

    ''' <summary>An open drawing: its database, its Land document and its queue of command strings.</summary>
    Public Class Document
        Public ReadOnly Property Database As DatabaseServices.Database
        Public ReadOnly Property AcadDocument As Object
        Friend ReadOnly Pending As New Queue(Of String)

        Public Sub New(fileName As String)
            Database = New DatabaseServices.Database(fileName)
            AcadDocument = New Autodesk.AECC.Interop.Land.AeccDocument(Database)
        End Sub

        ''' <summary>Queues a string for the command line; it runs once the current command returns.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            If echoCommand Then Console.WriteLine("Command: " & command)
            Pending.Enqueue(command)
        End Sub
    End Class

    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document
    End Class

    Public NotInheritable Class Application

        Public Shared Function ShowModalDialog(form As Form) As DialogResult
            Return form.ShowDialog()
        End Function

        ''' <summary>The host's help; this stand-in shows the topic on the command line.</summary>
        Public Shared Sub InvokeHelp(topic As String)
            Console.WriteLine("Help: " & topic)
        End Sub

    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Interop

    Public Interface AcadApplication
    End Interface

    Public Class AcadApplicationClass
        Implements AcadApplication
    End Class

End Namespace

Namespace VBA

    Public Interface [Global]
    End Interface

    Public Class GlobalClass
        Implements [Global]
    End Class

End Namespace

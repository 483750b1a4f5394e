Imports System.IO

''' <summary>Opens drawings in the host stand-in, with App.dll loaded as the host loads it, and runs commands there.</summary>
Module HostSession
    Private m_loaded As Boolean

    ''' <summary>Opens the given drawing text, or the sample drawing.</summary>
    Sub OpenDrawing(Optional text As String = Nothing)
        Dim fileName As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.drawing")
        If text IsNot Nothing Then
            fileName = Path.GetTempFileName()
            File.WriteAllText(fileName, text)
        End If
        Host.OpenDrawing(fileName)
        If text IsNot Nothing Then File.Delete(fileName)
        If Not m_loaded Then Host.LoadPlugin(GetType(Hypsometrie).Assembly.Location)
        m_loaded = True
    End Sub

    ''' <summary>Runs a command line in the host and gives back what its command line showed.</summary>
    Function Run(command As String) As String
        Return Capture(Sub() Host.Execute(command))
    End Function

    ''' <summary>What the action writes on the host's command line.</summary>
    Function Capture(action As Action) As String
        Dim output As New StringWriter, standardOutput As TextWriter = Console.Out
        Console.SetOut(output)
        Try
            action()
        Finally
            Console.SetOut(standardOutput)
        End Try
        Return output.ToString()
    End Function

    ''' <summary>Once a modal loop shows a form that fits, hands it to the action, which closes it.</summary>
    Function WhenShown(fits As Func(Of Form, Boolean), action As Action(Of Form)) As Timer
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim form As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(fits)
                                   If form Is Nothing Then Return
                                   timer.Stop()
                                   action(form)
                               End Sub
        timer.Start()
        Return timer
    End Function
End Module

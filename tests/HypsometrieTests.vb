Imports Microsoft.Win32
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests run one at a time, per the assembly attribute above, because each test changes the host's
''' open drawing and data directory, and one also writes to the registry.
''' </summary>
Public Class HypsometrieTests
    ''' <summary>
    ''' Registry key whose AEC\Directories subkey carries a DataDir value; the Czech test writes it
    ''' and then removes the whole tree.
    ''' </summary>
    Private Const CzechKey As String = "SOFTWARE\Autodesk\AutoCAD\R20.1\ACAD-F000:405"

    <Fact>
    Public Sub EachCommandLoadsItsScriptFromDataDirThenRunsIt()
        OpenDrawing()
        ' Each command builds its script path from the data directory, so "/tmp/c3d" becomes
        ' "/tmp/c3d/Reports/Net/Hypsometrie.lsp".
        Host.SetDataDir("/tmp/c3d")
        Try
            ' Each command loads its script and then runs its own command; the lowercase
            ' "importhyps" shows that the name matches regardless of case.
            Assert.Contains("Command: (load ""/tmp/c3d/Reports/Net/Hypsometrie.lsp"") " & vbLf & "Command: ExportElevations " & vbLf, Run("ExportHyps"))
            Assert.Contains("Command: (load ""/tmp/c3d/Reports/Net/Hypsometrie.lsp"") " & vbLf & "Command: ImportElevations " & vbLf, Run("importhyps"))
            Assert.Contains("Command: (load ""/tmp/c3d/Reports/Net/popis.lsp"") " & vbLf & "Command: AFKoord " & vbLf, Run("PopisSite"))
        Finally
            ' Cleared so that later tests do not inherit this data directory.
            Host.SetDataDir(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub CzechKeyComesBeforeEnglishOne()
        OpenDrawing()
        Host.SetDataDir("/tmp/en")
        ' The value ends in a slash, yet the expected path "/tmp/cz/Reports/Net/Hypsometrie.lsp"
        ' has only one, so a trailing separator is not doubled.
        Registry.SetValue("HKEY_LOCAL_MACHINE\" & CzechKey & "\AEC\Directories", "DataDir", "/tmp/cz/")
        Try
            Assert.Contains("(load ""/tmp/cz/Reports/Net/Hypsometrie.lsp"")", Run("ExportHyps"))
        Finally
            ' Removes the key written above together with every subkey under it.
            Registry.LocalMachine.DeleteSubKeyTree(CzechKey)
            Host.SetDataDir(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub DisplayFormOpensTheReportDialogOnlyWithAFinishedGroundProfile()
        ' The drawing's only profile is an existing-ground one, so displayForm must not show any
        ' form.
        OpenDrawing("alignment A" & vbLf & "start 0 0 0 0" & vbLf & "tangent 100" & vbLf & "profile ExistingGround T" & vbLf & "pvi 0 1" & vbLf & "pvi 100 2")
        Dim opened As Boolean = False
        ' The predicate accepts any form, so opened turns true if displayForm shows anything at
        ' all.
        Using timer As Timer = WhenShown(Function(form) True, Sub(form) opened = True)
            Run("displayForm")
        End Using
        Assert.False(opened)

        ' The sample drawing lists its profiles with their start and end stations in subitems 3
        ' and 4, and the increment starts at 20.
        OpenDrawing()
        Dim profiles As String = Nothing, increment As Decimal
        Using timer As Timer = WhenShown(Function(form) TypeOf form Is Report.ReportForm_DetailedGeometry,
                                         Sub(form)
                                             Dim dialog As Report.ReportForm_DetailedGeometry = form
                                             profiles = String.Join(";", dialog.ListView_Profiles.Items.Cast(Of ListViewItem).Select(Function(item) item.Text & "|" & item.SubItems(3).Text & "|" & item.SubItems(4).Text))
                                             increment = dialog.NumericUpDown_StationInc.Value
                                             dialog.Close()
                                         End Sub)
            Run("displayForm")
        End Using
        Assert.Equal("Niveleta 1|0.000|400.000;Niveleta 2|100.000|350.000", profiles)
        Assert.Equal(20D, increment)
    End Sub
End Class

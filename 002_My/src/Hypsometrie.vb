' Registers AutoCAD commands that look up a data directory in the registry, build an AutoLISP load
' expression for a LISP file under that directory's Reports\Net folder, and queue it on the active
' document followed by a LISP command. The three registry-based commands share the same two-key
' fallback. The first key is read, then the second, and if neither gives a value, a message is
' shown and nothing is queued. A separate command opens a report form instead. The extension's
' initialize and terminate hooks do nothing.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports System
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32
Imports System.Windows.Forms


Public Class Hypsometrie
    Implements IExtensionApplication

    ''' <summary>
    ''' Instance command that hands off entirely to the form's Run method.
    ''' </summary>
    <CommandMethod("displayForm")> Public Sub displayForm()

        ReportForm_DetailedGeometry.Run()

    End Sub

    <CommandMethod("ExportHyps")> Public Shared Sub ExportHyps()


        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim regLocation As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Autodesk\AutoCAD\R20.1\ACAD-F000:405\AEC\Directories"
        Dim valueName As String = "DataDir"
        Dim mainPath As String = "-"
        Dim str As Object = False

        ' GetValue returns Nothing when the key does not exist, and the String.Empty default when
        ' the key exists but has no DataDir value.
        str = Registry.GetValue(regLocation, valueName, String.Empty)
        If str <> Nothing Then
            mainPath = Registry.GetValue(regLocation, valueName, String.Empty).ToString
        Else
            regLocation = "HKEY_LOCAL_MACHINE\SOFTWARE\Autodesk\AutoCAD\R20.1\ACAD-F000:409\AEC\Directories"
            str = Registry.GetValue(regLocation, valueName, String.Empty)
            If str <> Nothing Then
                mainPath = Registry.GetValue(regLocation, valueName, String.Empty).ToString
            Else
                MessageBox.Show("Report is only for Czech or English version of CIVIL 3D 2014. If you are using another language version, you can load file 'Hypsometrie.LSP' from directory 'C:\ProgramData\Autodesk\C3D 2013\LANG\Data\Reports\Net\' (LANG is language version) and run command 'ExportElevations'.")
                ' In this branch mainPath stays "-", and the marker on the key path is what stops
                ' the load from being queued below.
                regLocation = "-" 'because checking in if statement
            End If
        End If

        ' Proceeds only when one of the two keys was found.
        If regLocation <> "-" Then

            Dim val As String = mainPath
            ' The directory value is joined as-is, so it must already end with a backslash for the
            ' resulting path to be valid.
            val += "Reports\Net\Hypsometrie.lsp"
            val = ControlChars.Quote + val + ControlChars.Quote

            val = "(load " + val + ") "

            ' LISP strings treat the backslash as an escape, hence the swap; for example, a
            ' directory of C:\Data\ yields (load "C:/Data/Reports/Net/Hypsometrie.lsp") with a
            ' trailing space.
            val = Replace(val, "\", "/")

            ' Both strings are queued rather than run at once, so the file is loaded before the
            ' command it defines is invoked; the trailing space in each string acts as Enter at
            ' the command line.
            doc.SendStringToExecute(val, False, False, True)
            doc.SendStringToExecute("ExportElevations ", False, False, True)

        End If

    End Sub

    ''' <summary>
    ''' Same lookup and load sequence as ExportHyps; only the message text and the queued
    ''' ImportElevations command differ.
    ''' </summary>
    <CommandMethod("ImportHyps")> Public Shared Sub ImportHyps()


        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim regLocation As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Autodesk\AutoCAD\R20.1\ACAD-F000:405\AEC\Directories"
        Dim valueName As String = "DataDir"
        Dim mainPath As String = "-"
        Dim str As Object = False

        str = Registry.GetValue(regLocation, valueName, String.Empty)
        If str <> Nothing Then
            mainPath = Registry.GetValue(regLocation, valueName, String.Empty).ToString
        Else
            regLocation = "HKEY_LOCAL_MACHINE\SOFTWARE\Autodesk\AutoCAD\R20.1\ACAD-F000:409\AEC\Directories"
            str = Registry.GetValue(regLocation, valueName, String.Empty)
            If str <> Nothing Then
                mainPath = Registry.GetValue(regLocation, valueName, String.Empty).ToString
            Else
                MessageBox.Show("Report is only for Czech or English version of CIVIL 3D 2014. If you are using another language version, you can load file 'Hypsometrie.LSP' from directory 'C:\ProgramData\Autodesk\C3D 2013\LANG\Data\Reports\Net\' (LANG is language version) and run command 'ImportElevations'")
                regLocation = "-" 'because checking in if statement
            End If
        End If

        If regLocation <> "-" Then

            Dim val As String = mainPath
            val += "Reports\Net\Hypsometrie.lsp"
            val = ControlChars.Quote + val + ControlChars.Quote

            val = "(load " + val + ") "

            val = Replace(val, "\", "/")

            doc.SendStringToExecute(val, False, False, True)
            doc.SendStringToExecute("ImportElevations ", False, False, True)

        End If

    End Sub

    ''' <summary>
    ''' Same sequence again, but it loads popis.lsp and queues AFKoord.
    ''' </summary>
    <CommandMethod("PopisSite")> Public Shared Sub PopisSite()


        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim regLocation As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Autodesk\AutoCAD\R20.1\ACAD-F000:405\AEC\Directories"
        Dim valueName As String = "DataDir"
        Dim mainPath As String = "-"
        Dim str As Object = False

        str = Registry.GetValue(regLocation, valueName, String.Empty)
        If str <> Nothing Then
            mainPath = Registry.GetValue(regLocation, valueName, String.Empty).ToString
        Else
            regLocation = "HKEY_LOCAL_MACHINE\SOFTWARE\Autodesk\AutoCAD\R20.1\ACAD-F000:409\AEC\Directories"
            str = Registry.GetValue(regLocation, valueName, String.Empty)
            If str <> Nothing Then
                mainPath = Registry.GetValue(regLocation, valueName, String.Empty).ToString
            Else
                MessageBox.Show("Report is only for Czech or English version of CIVIL 3D 2014. If you are using another language version, you can load file 'Popis.LSP' from directory 'C:\ProgramData\Autodesk\C3D 2013\LANG\Data\Reports\Net\' (LANG is language version) and run command 'AFKoord'")
                regLocation = "-" 'because checking in if statement
            End If
        End If

        If regLocation <> "-" Then

            Dim val As String = mainPath
            val += "Reports\Net\popis.lsp"
            val = ControlChars.Quote + val + ControlChars.Quote

            val = "(load " + val + ") "

            val = Replace(val, "\", "/")

            doc.SendStringToExecute(val, False, False, True)
            doc.SendStringToExecute("AFKoord ", False, False, True)


        End If


    End Sub



    ''' <summary>
    ''' No work is done when the assembly is loaded or unloaded.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize

    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate

    End Sub

End Class

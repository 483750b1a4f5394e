Imports Autodesk.AECC.Interop.Land

''' <summary>
''' The report's link to the host: the Land database of the drawing open there, and the host's help.
''' </summary>
Friend Class ReportApplication

    Public Shared ReadOnly Property AeccXDatabase As AeccDatabase
        Get
            Dim oDocument As AeccDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.AcadDocument
            Return oDocument.Database
        End Get
    End Property

    Public Shared Sub InvokeHelp(topic As String)
        Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(topic)
    End Sub

End Class

''' <summary>
''' Holds shared default instances of the VBA globals and the AutoCAD COM application object.
''' </summary>
Module UpgradeSupport
    Friend VBAGlobal_definst As VBA.Global = New VBA.GlobalClass
    Friend AutoCADAcadApplication_definst As Autodesk.AutoCAD.Interop.AcadApplication = New Autodesk.AutoCAD.Interop.AcadApplicationClass
End Module

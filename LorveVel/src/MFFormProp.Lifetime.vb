' Constructs the form and cleans it up. The constructor creates the designer controls, stores a
' table mapping each listed MFForm.SystemVersions value to an integer, and then calls
' HandleAppRebrand. Dispose releases the designer component container before the base form cleans
' up.
Imports TalroVel.MiForms

Partial Public Class MFFormProp
    Inherits System.Windows.Forms.Form

#Region " Initialization "

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' create the mapping of version to property control.
        Dim dictVersionHasPropertyMapping As New Generic.Dictionary(Of MFForm.SystemVersions, Integer)
        ' Versions are numbered from 0 upward in ascending order, so Version4_x gives 0 and
        ' Version10_0 gives 9. Add throws if a key repeats.
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version4_x, 0)
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version5_0, 1)
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version6_0, 2)
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version7_0, 3)
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version8_0, 4)
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version8_5, 5)
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version8_6, 6)
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version9_0, 7)
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version9_5, 8)
        dictVersionHasPropertyMapping.Add(MFForm.SystemVersions.Version10_0, 9)
        Me.FormVersionPropertyVersionMapping = dictVersionHasPropertyMapping
        ' Runs last, after the controls and the mapping exist.
        HandleAppRebrand()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The container is released only on an explicit Dispose, not during finalization.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class

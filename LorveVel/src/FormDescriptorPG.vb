' Offers the names of every control on every page of an MFForm as dropdown standard values for a
' string property, each name wrapped in square brackets.
Imports System
Imports System.ComponentModel
Public Class FormDescriptorPG
    Inherits System.ComponentModel.StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim tempValues As ArrayList
        Dim frm As MFForm
        Dim xpage As MFFormPage
        Dim xctrl As MFFormControl

        ' context.Instance must be the MFForm being edited, or the DirectCast throws.
        frm = DirectCast(context.Instance, MFForm)
        tempValues = New ArrayList
        For Each xpage In frm.Pages
            For Each xctrl In xpage.ControlList
                tempValues.Add("[" & xctrl.Name & "]")
            Next
        Next
        Return New TypeConverter.StandardValuesCollection(tempValues)
    End Function
End Class

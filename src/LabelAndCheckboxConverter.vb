''' <summary>
''' Converter behind the LabelAndCheckbox resource (Application.xaml). prop_data_summarize_at binds
''' a column's Name and Checked through it into the CheckBox Tag, which then holds both values as
''' an array.
''' </summary>
Public Class LabelAndCheckboxConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IMultiValueConverter.Convert
        Return values.Clone()
    End Function

    ' The Tag binding is one way, so nothing is converted back.
    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As Globalization.CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class

' Lists the selectable styles and converts between a Styles value and its name for WPF bindings.
Imports System.Windows.Controls
Imports System.Windows

Public Enum Styles
    SIPStyle
    BlueStyle
End Enum

Public Class MyEnumToStringConverter
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(ByVal value As Object, _
           ByVal targetType As System.Type, _
           ByVal parameter As Object, _
           ByVal culture As System.Globalization.CultureInfo) _
           As Object Implements System.Windows.Data.IValueConverter.Convert
        ' Any bound value is shown by its ToString, for example Styles.BlueStyle becomes
        ' "BlueStyle".
        Return value.ToString
    End Function

    Public Function ConvertBack(ByVal value As Object, _
           ByVal targetType As System.Type, _
           ByVal parameter As Object, _
           ByVal culture As System.Globalization.CultureInfo) _
           As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' The parse ignores case, so "bluestyle" gives Styles.BlueStyle. A name that matches no
        ' member makes Enum.Parse throw.
        Return CType([Enum].Parse(GetType(Styles), value.ToString, True), Styles)
    End Function
End Class

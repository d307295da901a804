' Turns a shell item bound in the UI into readable text by calling ShellHelper.GetDisplayName. Any
' value that is not a ShellObject, or whose name lookup throws, becomes Nothing instead of raising
' a binding error.
Imports System.Windows.Data
Imports Microsoft.WindowsAPICodePack.Shell

Public Class ParsingNameConverter
    Implements IValueConverter

    Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        If (TypeOf value Is ShellObject) Then
            Try
                Return ShellHelper.GetDisplayName(CType(value, ShellObject))
            Catch ex As Exception
                Return Nothing
            End Try
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' The binding is one-way only, so any edited value is dropped.
    ''' </summary>
    Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class

''' <summary>
''' Formats a double to fit about length characters by working out how many decimal places remain
''' after the sign, the integer digits and the decimal point.
''' </summary>
Public Class NumberFormatUtils
    Public Const FORMAT_DOUBLE_MAX_SUPPORT_LENGTH As Integer = 16
    Public Shared Function FormatDouble(ByVal value As Double, ByVal length As Integer) As String
        Dim current_figure As Double
        Dim need_figure As Integer
        Dim need_rest As Integer
        Dim figure_log As Double

        Dim format_str As String

        If length <= 0 Then
            Throw New ArgumentException("width <= 0")
        End If
        If length > FORMAT_DOUBLE_MAX_SUPPORT_LENGTH Then
            Throw New ArgumentException("width > " + FORMAT_DOUBLE_MAX_SUPPORT_LENGTH.ToString)
        End If
        If Double.IsInfinity(value) OrElse Double.IsNaN(value) OrElse value = 0 Then
            Return value.ToString
        End If
        If value > 0 Then
            current_figure = value
        Else
            current_figure = -value
            ''マイナス記号分減らす
            length = length - 1
        End If

        ''請求表せる桁数 - 整数の真に表せる桁数
        ''-1 ... 小数点
        figure_log = Math.Log10(current_figure)
        ' Counts the integer digits: 123.456 gives log10 2.09 and so 3 digits. Values below 1
        ' count the leading 0 as one digit.
        If figure_log >= 0 Then
            need_figure = CInt(Int(figure_log + 1))
        Else
            need_figure = 1
        End If
        ' Example: 123.456 with length 8 gives 8-3-1 = 4 and format 0.####, which prints 123.456.
        ' With no room left, the value is rounded to an integer, which can be wider than length.
        need_rest = length - need_figure - 1
        If need_rest > 0 Then
            format_str = "0.".PadRight(need_rest + 2, "#"c)
        Else
            format_str = "0"
        End If
        Return Format(value, format_str)
    End Function
End Class

Imports System.Drawing

Namespace Functions
''' <summary>
''' Converts colour values. ColHex turns an integer into a six-digit hex string with its outer byte
''' pairs swapped. FromHSL builds a Color from hue, saturation and brightness, calling GetRgbValue
''' once per channel.
''' </summary>
Public Class Colour

    Public Shared Function ColHex(ByVal no As Integer) As String
        Dim cll As String
        Dim cmm As String
        Dim chh As String
        Dim cc As String
        ' The hex text is padded to six digits, then the first and last pairs are swapped: 255
        ' gives "0000FF" and returns "FF0000".
        cc = Hex(no)
        Do While Len(cc) < 6
            cc = "0" & cc
        Loop
        chh = Mid(cc, 3, 2)
        Dim temp As String = Mid(cc, 5, 2)
        cll = Mid(cc, 1, 2)
        cmm = temp & chh & cll
        Return cmm
    End Function
    Public Shared Function FromHSL(ByVal hue As Single, ByVal saturation As Single, ByVal brightness As Single) As Color

        ' Zero saturation gives a grey. For hue 0, saturation 1 and brightness 0.5, temp1 is 1 and
        ' temp2 is 0, which gives red 255, green 0 and blue 0.
        If saturation = 0 Then
            Dim value As Integer = CInt(brightness * 255)
            Return Color.FromArgb(value, value, value)
        Else
            Dim temp1, temp2 As Double, red, green, blue As Integer

            If brightness > 0.5 Then
                temp1 = brightness + saturation - (brightness * saturation)
                temp2 = CDbl(2 * brightness - temp1)
            Else
                temp1 = brightness * (1.0 + saturation)
                temp2 = 2 * brightness - temp1
            End If

            red = GetRgbValue(temp2, temp1, hue + 120.0)
            green = GetRgbValue(temp2, temp1, hue)
            blue = GetRgbValue(temp2, temp1, hue - 120.0)
            Return System.Drawing.Color.FromArgb(red, green, blue)
        End If

    End Function

    ''' <summary>
    ''' 4.25 is 255 divided by 60, so hues 0 to 60 ramp from 255*n1 up to 255*n2, and hues 180 to
    ''' 240 ramp back down. Only one wrap of 360 is applied.
    ''' </summary>
    Public Shared Function GetRgbValue(ByVal n1 As Double, ByVal n2 As Double, ByVal hue As Double) As Integer

        ' Hue is in the range 0 - 360
        If hue > 360 Then
            hue -= 360
        ElseIf hue < 0 Then
            hue += 360
        End If

        ' Find the value
        If hue < 60 Then
            Return CInt(4.25 * ((60 - hue) * n1 + hue * n2))
        ElseIf hue < 180 Then
            Return CInt(255 * n2)
        ElseIf hue < 240 Then
            Return CInt(4.25 * ((hue - 180) * n1 - (hue - 240) * n2))
        Else
            Return CInt(255 * n1)
        End If

    End Function
End Class
End Namespace

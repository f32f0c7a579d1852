''' <summary>
''' Turns palette colour names into CSS text. Each method looks the source colour up through the
''' kernel given at construction, multiplies its RGB channels by multiplyFactor, and formats the
''' result. GetColorString and GetColor return a colour declaration or a bare rgba()/rgb() value.
''' GetBackgroundColor combines two looked-up colours into vendor-prefixed linear-gradient rules
''' plus a DXImageTransform filter written in #AARRGGBB hex. The methods share only the kernel, so
''' they can be called in any order.
''' </summary>
Public Class ColorHelper
    Private kernel As LMHypKernelWrp10.CLMKernel

    Sub New(kernel As LMHypKernelWrp10.CLMKernel)
        MyBase.New()
        Me.kernel = kernel
    End Sub

    Public Function GetColorString(color1src As String, multiplyFactor As Single) As String
        Dim mnucolorA As String
        Dim mnucolorB As String

        Dim A1, R1, G1, B1 As Integer
        Dim outputstring As String

        Dim opacity1 As Double

        ' The palette lookup supplies the opacity and the R, G and B channels; A1 is not used
        ' after this call.
        Me.kernel.FindColorInPalette(color1src, opacity1, R1, G1, B1, A1, -1)
        ' Convert.ToInt32 rounds a Single half to even, so 200 * 0.5 gives 100 and 101 * 0.5
        ' (50.5) gives 50. Nothing clamps the result, so a factor above 1 can push a channel past
        ' 255.
        R1 = Convert.ToInt32(R1 * multiplyFactor)
        G1 = Convert.ToInt32(G1 * multiplyFactor)
        B1 = Convert.ToInt32(B1 * multiplyFactor)
        ' The opacity is formatted with N3 in the invariant culture, so it always uses a period
        ' and three decimals (0.5 becomes "0.500"). This keeps the rgba() valid where the current
        ' culture uses a comma as the decimal separator.
        mnucolorA = "rgba(" & R1 & ", " & G1 & ", " & B1 & ", " & opacity1.ToString("N3", Globalization.CultureInfo.InvariantCulture) & ")"
        mnucolorB = "rgb(" & R1 & ", " & G1 & ", " & B1 & ")"

        ' Both declarations are emitted, rgba first and then rgb, each ending with a semicolon, so
        ' the result can be pasted directly into a style attribute.
        outputstring = "color: " & mnucolorA & ";color:" & mnucolorB & ";"

        GetColorString = outputstring

    End Function

    Public Function GetColor(color1src As String, multiplyFactor As Single, withA As Boolean) As String
        Dim mnucolorA As String
        Dim mnucolorB As String

        Dim A1, R1, G1, B1 As Integer


        Dim opacity1 As Double

        Me.kernel.FindColorInPalette(color1src, opacity1, R1, G1, B1, A1, -1)
        R1 = Convert.ToInt32(R1 * multiplyFactor)
        G1 = Convert.ToInt32(G1 * multiplyFactor)
        B1 = Convert.ToInt32(B1 * multiplyFactor)
        mnucolorA = "rgba(" & R1 & ", " & G1 & ", " & B1 & ", " & opacity1.ToString("N3", Globalization.CultureInfo.InvariantCulture) & ")"
        mnucolorB = "rgb(" & R1 & ", " & G1 & ", " & B1 & ")"

        ' Both forms are built every time, and withA only chooses which one is returned.
        If withA Then
            GetColor = mnucolorA
        Else
            GetColor = mnucolorB
        End If

    End Function

    Public Function GetBackgroundColor(color1src As String,
                                       color2src As String,
                                       multiplyFactor As Single,
                                       gradientkey As String) As String

        Dim mnucolor1A As String
        Dim mnucolor1B As String
        Dim mnucolor2A As String
        Dim mnucolor2B As String

        Dim A1, R1, G1, B1 As Integer
        Dim A2, R2, G2, B2 As Integer
        Dim outputstring As String
        Dim outputstringIE As String
        Dim gradienttype As Integer

        Dim color1 As System.Drawing.Color
        Dim color2 As System.Drawing.Color

        Dim opacity1, opacity2 As Double

        Me.kernel.FindColorInPalette(color1src, opacity1, R1, G1, B1, A1, -1)
        Me.kernel.FindColorInPalette(color2src, opacity2, R2, G2, B2, A2, -1)
        R1 = Convert.ToInt32(R1 * multiplyFactor)
        R2 = Convert.ToInt32(R2 * multiplyFactor)
        G1 = Convert.ToInt32(G1 * multiplyFactor)
        G2 = Convert.ToInt32(G2 * multiplyFactor)
        B1 = Convert.ToInt32(B1 * multiplyFactor)
        B2 = Convert.ToInt32(B2 * multiplyFactor)
        mnucolor1A = "rgba(" & R1 & ", " & G1 & ", " & B1 & ", " & opacity1.ToString("N3", Globalization.CultureInfo.InvariantCulture) & ")"
        mnucolor2A = "rgba(" & R2 & ", " & G2 & ", " & B2 & ", " & opacity2.ToString("N3", Globalization.CultureInfo.InvariantCulture) & ")"

        ' Opacity is scaled to a 0–255 alpha, so 0.5 * 255 = 127.5 rounds to 128. FromArgb throws
        ' ArgumentException if an opacity outside 0–1, or a scaled channel above 255, gives a
        ' component outside 0–255.
        color1 = System.Drawing.Color.FromArgb(Convert.ToInt32(opacity1 * 255), R1, G1, B1)
        color2 = System.Drawing.Color.FromArgb(Convert.ToInt32(opacity2 * 255), R2, G2, B2)

        ' Alpha comes first, matching the #AARRGGBB order the filter expects. For example, alpha
        ' 128 with RGB (255, 0, 0) gives #80FF0000.
        mnucolor1B = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", color1.A, color1.R, color1.G, color1.B)
        mnucolor2B = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", color2.A, color2.R, color2.G, color2.B)
        ' Defaults to 1 for the filter. Only the vertical case changes it to 0, so the horizontal
        ' and both diagonal cases pass 1.
        gradienttype = 1

        outputstring = ""
        outputstringIE = ""
        ' There is no Case Else, so an unrecognised key leaves both strings empty, and only the
        ' filter built below is returned, blending colour 1 to colour 2 with gradientType 1.
        Select Case gradientkey
            Case "none"
                outputstring = ""
                ' With no gradient, the second colour is replaced by the first, so the filter
                ' below draws a solid colour. Only this case sets a plain background-color.
                mnucolor2A = mnucolor1A
                mnucolor2B = mnucolor1B
                outputstringIE = "background-color: " & mnucolor1A & "; "
            Case "horizontal"
                outputstring = "background-image: -webkit-linear-gradient(left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -moz-linear-gradient(left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -o-linear-gradient(left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -webkit-gradient(linear, left top, right top, color-stop(0, " & mnucolor1A & "), color-stop(1, " & mnucolor2A & "));" & "background-image: -ms-linear-gradient(left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: linear-gradient(to right, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);"
            Case "vertical"
                gradienttype = 0
                outputstring = "background-image: -webkit-linear-gradient(top, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -moz-linear-gradient(top, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -o-linear-gradient(top, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -webkit-gradient(linear, left top, left bottom, color-stop(0, " & mnucolor1A & "), color-stop(1, " & mnucolor2A & "));" & "background-image: -ms-linear-gradient(top, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: linear-gradient(to bottom, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);"
            Case "diagonaltlbr"
                outputstring = "background-image: -webkit-linear-gradient(top left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -moz-linear-gradient(top left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -o-linear-gradient(top left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -webkit-gradient(linear, left top, right bottom, color-stop(0, " & mnucolor1A & "), color-stop(1, " & mnucolor2A & "));" & "background-image: -ms-linear-gradient(top left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: linear-gradient(to bottom right, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);"
            Case "diagonalbltr"
                outputstring = "background-image: -webkit-linear-gradient(bottom left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -moz-linear-gradient(bottom left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -o-linear-gradient(bottom left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: -webkit-gradient(linear, left bottom, right top, color-stop(0, " & mnucolor1A & "), color-stop(1, " & mnucolor2A & "));" & "background-image: -ms-linear-gradient(bottom left, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);" & "background-image: linear-gradient(to top right, " & mnucolor1A & " 0%, " & mnucolor2A & " 100%);"

        End Select

        ' The filter is appended for every key, including "none", using the hex forms rather than
        ' rgba().
        outputstring = outputstring & "filter:progid:DXImageTransform.Microsoft.gradient(startColorstr=" & mnucolor1B & ",endColorstr=" & mnucolor2B & ", gradientType=" & gradienttype & ");"

        ' The background-color part goes before the gradient rules, joined by a single space, so
        ' the result starts with a space whenever the key is not "none".
        GetBackgroundColor = outputstringIE & " " & outputstring

    End Function


End Class

Imports Xunit

Public Class MapHelpersTests

    <Fact>
    Public Sub FormatToPK_gives_kilometres_plus_three_digit_metres()
        ' FormatToPK drops the fraction and splits whole metres into kilometres and a three-digit
        ' metre part, so 2345.4 gives 2 km and 345 m, written "2+345", and 45 is padded to
        ' "0+045".
        Assert.Equal("0+045", ModF.FormatToPK(45))
        Assert.Equal("2+345", ModF.FormatToPK(2345.4))
        ' A negative distance keeps its sign in front of the whole label, so -12 reads "-0+012"
        ' and not "0+-012".
        Assert.Equal("-0+012", ModF.FormatToPK(-12))
    End Sub

    <Fact>
    Public Sub SelectedComboText_is_Nothing_without_a_selection()
        Using oCombo As New System.Windows.Forms.ComboBox
            oCombo.Items.AddRange(New Object() {"RED1", "RED2"})
            ' Before any item is chosen, SelectedIndex is -1, and the helper is expected to return
            ' Nothing rather than an empty string.
            Assert.Null(ModF.getSelectedTextFromCombo(oCombo))
            oCombo.SelectedIndex = 1
            Assert.Equal("RED2", ModF.getSelectedTextFromCombo(oCombo))
        End Using
    End Sub

    <Fact>
    Public Sub Inches_to_mm_use_the_nominal_diameter()
        Assert.Equal(80, ModF.PolegadasToValue("3""", ModF.TipoConversion.ToMM))
        Assert.Equal(65, ModF.PolegadasToValue("2 1/2", ModF.TipoConversion.ToMM))
        Assert.Equal(178, ModF.PolegadasToValue("7", ModF.TipoConversion.ToMM))
        ' Sizes map to their nominal millimetres, not an exact conversion: 3" gives 80, not 76.2.
        ' A text that is not in inches, such as "DN80", gives 0.
        Assert.Equal(0, ModF.PolegadasToValue("DN80", ModF.TipoConversion.ToMM))
    End Sub

    <Fact>
    Public Sub TrapKey_lets_digits_through_and_decimals_only_when_asked()
        Assert.False(ModF.TrapKey(Asc("7"), False))
        ' TrapKey returns False for a key it lets through, so digits and 8 (the backspace code)
        ' pass.
        Assert.False(ModF.TrapKey(8, False))
        Assert.True(ModF.TrapKey(Asc(","), False))
        ' A comma is trapped unless the second argument allows decimals.
        Assert.False(ModF.TrapKey(Asc(","), True))
        Assert.True(ModF.TrapKey(Asc("a"), True))
    End Sub

    <Fact>
    Public Sub SnapTolerance_is_pixels_times_scale_or_the_default()
        ' 10 pixels times a scale of 0.5 gives a tolerance of 5.0 map units.
        Assert.Equal(5.0, ModGIS_Snap2.SnapTolerance(10, 0.5), 9)
        ' A scale of 0 gives no usable product, so the default constant is returned instead.
        Assert.Equal(ModGIS_Snap2.DEFAULT_SNAP_TOLERANCE, ModGIS_Snap2.SnapTolerance(10, 0))
    End Sub

End Class

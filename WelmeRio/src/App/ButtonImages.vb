Namespace Global.App
    ''' <summary>
    ''' The button and picture images the forms load, as plain placeholder images of the size of the
    ''' control that shows them (the program's own icons are not in the sources).
    ''' </summary>
    Friend Module ButtonImages
        ''' <summary>
        ''' Each field is a separate Bitmap made once, when the module is first used, and kept for
        ''' the life of the program; the 16-pixel ones take the default grey fill.
        ''' </summary>
        Friend ReadOnly open As Image = Plain(16, 16)
        Friend ReadOnly Save As Image = Plain(16, 16)
        Friend ReadOnly delete As Image = Plain(16, 16)
        Friend ReadOnly up1 As Image = Plain(16, 16)
        Friend ReadOnly down1 As Image = Plain(16, 16)
        Friend ReadOnly arrows_open As Image = Plain(16, 16)
        Friend ReadOnly arrows_close As Image = Plain(16, 16)
        ''' <summary>
        ''' These three are the only images given a fill colour, so only they differ from the
        ''' Gainsboro default.
        ''' </summary>
        Friend ReadOnly btn15 As Image = Plain(15, 15, Color.YellowGreen)
        Friend ReadOnly btn25 As Image = Plain(25, 25, Color.YellowGreen)
        Friend ReadOnly btnGrey As Image = Plain(15, 15, Color.DarkGray)
        Friend ReadOnly hex_flat As Image = Plain(43, 43)
        Friend ReadOnly hex_pointy As Image = Plain(43, 43)
        Friend ReadOnly sq_flat As Image = Plain(43, 43)
        Friend ReadOnly sq_pointy As Image = Plain(43, 43)
        Friend ReadOnly tile_triag As Image = Plain(43, 43)
        Friend ReadOnly flip_b As Image = Plain(124, 102)
        Friend ReadOnly flip_l As Image = Plain(124, 102)
        Friend ReadOnly flip_ll As Image = Plain(124, 102)
        Friend ReadOnly flip_lr As Image = Plain(124, 102)
        Friend ReadOnly flip_r As Image = Plain(124, 102)
        Friend ReadOnly flip_t As Image = Plain(124, 102)
        Friend ReadOnly flip_ul As Image = Plain(124, 102)
        Friend ReadOnly flip_ur As Image = Plain(124, 102)

        ''' <summary>
        ''' Builds a solid image of the given size with a one-pixel DimGray frame; an omitted fill
        ''' arrives as Color.Empty.
        ''' </summary>
        Private Function Plain(ByVal width As Integer, ByVal height As Integer, Optional ByVal fill As Color = Nothing) As Image
            Dim bmp As New Bitmap(width, height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(If(fill.IsEmpty, Color.Gainsboro, fill))
                ' The outline is drawn one pixel wider and taller than its size, so width - 1 and
                ' height - 1 put the frame on the last column and row (for 16 by 16, at x and y
                ' 15).
                g.DrawRectangle(Pens.DimGray, 0, 0, width - 1, height - 1)
            End Using
            ' Only the Graphics is disposed; the bitmap is handed to the caller.
            Return bmp
        End Function
    End Module
End Namespace

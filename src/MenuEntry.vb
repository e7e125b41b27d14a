' Holds a menu item's text and enabled flag, and draws a resizable framed panel from one texture:
' an optional translucent fill plus eight border pieces, where corners keep their 16 by 16 size
' and edges stretch to fit dest.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics

Public Class MenuEntry
    Public Enabled As Boolean = True
    Public Text As String = ""
End Class
Public Class MenuGFX
    ''' <summary>
    ''' Source cells are 16 by 16 in columns x 64, 80, 96 and rows y 0, 16, 48. For dest
    ''' 10,20,100,60 the corners land at 10,20 / 94,20 / 10,64 / 94,64, the top and bottom edges are
    ''' 68 wide and the sides 28 tall; a dest under 32 in either direction gives the stretched edges
    ''' a negative size.
    ''' </summary>
    Public Shared Sub DrawMenuGFX(dest As Rectangle, clrColor As Color, bg As Boolean, sb As SpriteBatch, t2d As Texture2D, Optional bgAlpha As Double = 0.99)
        Dim width As Integer = 16
        Dim height As Integer = 16
        Dim c As Color = clrColor
        Dim r As Rectangle
        Dim d As Rectangle
        If bg Then
            r = New Rectangle(0, 0, 64, 32)
            d = New Rectangle(dest.X + 3, dest.Y + 3, dest.Width - 6, dest.Height - 6)
            ' Multiplying the colour by bgAlpha scales all four channels, which fades the fill
            ' under AlphaBlend; the 3 pixel inset keeps the fill inside the border.
            sb.Draw(t2d, d, r, c * CSng(bgAlpha))
        End If
        ' TOP LEFT
        r = New Rectangle(64, 0, width, height)
        d = New Rectangle(dest.X, dest.Y, width, height)
        sb.Draw(t2d, d, r, c)

        ' TOP CENTER
        r = New Rectangle(64 + width, 0, width, height)
        d = New Rectangle(dest.X + width, dest.Y, dest.Width - (width * 2), height)
        sb.Draw(t2d, d, r, c)

        ' TOP RIGHT
        r = New Rectangle(64 + (width * 2), 0, width, height)
        d = New Rectangle(dest.X + dest.Width - width, dest.Y, width, height)
        sb.Draw(t2d, d, r, c)

        ' MIDDLE LEFT
        r = New Rectangle(64, 16, width, height)
        d = New Rectangle(dest.X, dest.Y + height, width, dest.Height - (height * 2))
        sb.Draw(t2d, d, r, c)

        ' MIDDLE RIGHT
        r = New Rectangle(64 + (width * 2), 16, width, height)
        d = New Rectangle(dest.X + dest.Width - width, dest.Y + height, width, dest.Height - (height * 2))
        sb.Draw(t2d, d, r, c)

        ' BOTTOM LEFT
        r = New Rectangle(64, 16 + 32, width, height)
        d = New Rectangle(dest.X, dest.Y + dest.Height - height, width, height)
        sb.Draw(t2d, d, r, c)

        ' BOTTOM CENTER
        r = New Rectangle(64 + width, 16 + 32, width, height)
        d = New Rectangle(dest.X + width, dest.Y + dest.Height - height, dest.Width - (width * 2), height)
        sb.Draw(t2d, d, r, c)

        ' BOTTOM RIGHT
        r = New Rectangle(64 + (width * 2), 16 + 32, width, height)
        d = New Rectangle(dest.X + dest.Width - width, dest.Y + dest.Height - height, width, height)
        sb.Draw(t2d, d, r, c)
    End Sub
End Class

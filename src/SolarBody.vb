Imports Microsoft.Xna.Framework

''' <summary>
''' Plain field record; Sattelites holds further SolarBody records, so bodies can nest.
''' </summary>
Public Class SolarBody
    Public Name As String, StartPOS As Point, Speed As Double, orbit As Double, Parent As Point
    Public Size As Point, Info As String, Colour As Color, Rotation As Single, RotationSpeed As Single
    Public Dist As Integer, Fixed As Boolean, veri As Point, Drawpt As Point, DrawSz As Point, RotDr As Vector2, Drawable As Boolean
    Public MiniMap As Point
    Private vari As Integer
    Public Showing As Boolean, Type As Integer, Sattelites() As SolarBody, satts As Integer
    Public hassatt As Boolean, issatt As Boolean
    Public LandValue As Integer, Reward As Double

    Public Gravity As Single, timescale As Single
    Public atmosphere As Boolean, AirFriction As Single
    Public landable As Boolean, hasocean As Boolean, oceanH As Integer, Colous() As Color
    Public destroyed As Boolean, heit As Integer, gastype As Integer, parint As Integer
    Public manual As Boolean, showme As Boolean, weather As Integer
    Public Ores() As Single
    ''' <summary>
    ''' One tick of motion for table(1 to last): each body goes round its parent (parint, listed
    ''' before it) at Dist by Speed, and turns by RotationSpeed. Parent keeps the parent's place.
    ''' </summary>
    Public Shared Sub Advance(ByVal table() As SolarBody, ByVal last As Integer)
        For i = 1 To last
            table(i).orbit += table(i).Speed
            table(i).Rotation += table(i).RotationSpeed
            table(i).Parent = table(table(i).parint).Place()
        Next
    End Sub

    ''' <summary>
    ''' The body's place in world units, the star at 0,0.
    ''' </summary>
    Public Function Place() As Point
        Return New Point(Parent.X + CInt(Dist * Math.Cos(orbit)), Parent.Y + CInt(Dist * Math.Sin(orbit)))
    End Function

    ''' <summary>
    ''' Puts table(0 to last) on screen for the view's offset and scale: Drawpt the centre, DrawSz
    ''' the size, Drawable when on screen; MiniMap the place from the ship at 1/16, Showing when
    ''' that fits the 200x100 minimap.
    ''' </summary>
    Public Shared Sub Locate(ByVal table() As SolarBody, ByVal last As Integer, ByVal offset As Point, ByVal scale As Integer)
        For i = 0 To last
            Dim b As SolarBody = table(i)
            Dim p As Point = b.Place()
            b.Drawpt = New Point(640 + offset.X + p.X * scale, 360 + offset.Y + p.Y * scale)
            b.DrawSz = New Point(b.Size.X * scale, b.Size.Y * scale)
            b.Drawable = b.Drawpt.X + b.DrawSz.X / 2 > 0 And b.Drawpt.X - b.DrawSz.X / 2 < 1280 And b.Drawpt.Y + b.DrawSz.Y / 2 > 0 And b.Drawpt.Y - b.DrawSz.Y / 2 < 720
            b.MiniMap = New Point(CInt((p.X + offset.X / scale) / 16), CInt((p.Y + offset.Y / scale) / 16))
            b.Showing = Math.Abs(b.MiniMap.X) <= 98 And Math.Abs(b.MiniMap.Y) <= 48
        Next
    End Sub
End Class

' Plain data record for a star system: its place, colour, size and orbiting SolarBody array.
Imports Microsoft.Xna.Framework

Public Class Star
    Public Name As String, loca As Point, Bodies() As SolarBody, colour As Color, Size As Integer, Offscreen As Boolean
    Public Handmade As Boolean
    Public Aliens As Boolean
End Class

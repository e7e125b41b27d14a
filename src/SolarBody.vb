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
End Class

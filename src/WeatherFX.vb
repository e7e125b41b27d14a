' Holds the location and velocity of a weather effect.
Imports Microsoft.Xna.Framework
Public Class WeatherFX
    Public location As Vector2
    Public velocity As Vector2
End Class

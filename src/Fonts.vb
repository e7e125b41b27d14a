Imports Microsoft.Xna.Framework.Graphics

''' <summary>
''' The game's sprite fonts, loaded once from Content/Fonts by Game1.LoadContent.
''' </summary>
Public Class Fonts
    ''' <summary>
    ''' Every field stays Nothing until Load has run, so any draw that uses one of them must come
    ''' after Globals.Content is set and Load is called.
    ''' </summary>
    Public Shared Arial_8, Arial_14, Arial_16, Georgia_16, OCRAEXT, OCRAEXT8, Quartz, TNR As SpriteFont
    ''' <summary>
    ''' Each name is a path under the content root of Globals.Content, and a missing asset throws at
    ''' its line, which leaves the fonts after it unloaded.
    ''' </summary>
    Public Shared Sub Load()
        Arial_8 = Globals.Content.Load(Of SpriteFont)("Fonts/Arial_8")
        Arial_14 = Globals.Content.Load(Of SpriteFont)("Fonts/Arial_14")
        Arial_16 = Globals.Content.Load(Of SpriteFont)("Fonts/Arial_16")
        Georgia_16 = Globals.Content.Load(Of SpriteFont)("Fonts/Georgia_16")
        OCRAEXT = Globals.Content.Load(Of SpriteFont)("Fonts/OCRAEXT")
        OCRAEXT8 = Globals.Content.Load(Of SpriteFont)("Fonts/OCRAEXT8")
        Quartz = Globals.Content.Load(Of SpriteFont)("Fonts/Quartz")
        TNR = Globals.Content.Load(Of SpriteFont)("Fonts/TNR")
    End Sub
End Class

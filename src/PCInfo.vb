' Holds the game's shared state in Shared fields and modules, builds the star list from a seed,
' and runs the frame loop. Game1 renders every screen into a fixed 1280 by 720 render target and
' stretches it over the window. Each Update lets ScreenManager run the screens before Input
' captures the keyboard. The Reset methods restore PCInfo and PlayerShit to their starting values,
' and Stars.LoadDefaults draws all its random values from PCInfo.Seed.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input

Public Class PCInfo
    Public Shared Cores, XThreds, StarNo As Integer
    Public Shared StarName, BodyName As String
    Public Shared POS_GM, POS_SS, POS_CB As Point
    Public Shared Body As Integer
    Public Shared CurrentStarNo As Integer
    Public Shared Seed As Integer
    Public Shared Mater As Integer()
    ''' <summary>
    ''' Back to the start of a new game: at the Sun, nothing selected, seed 0.
    ''' </summary>
    Public Shared Sub Reset()
        Cores = 0
        XThreds = 0
        StarNo = 0
        CurrentStarNo = 0
        StarName = "Sun"
        BodyName = "None"
        POS_GM = Point.Zero
        POS_SS = Point.Zero
        POS_CB = Point.Zero
        Body = 0
        Seed = 0
        ' Mater is left Nothing, so it must be assigned again before anything indexes it.
        Mater = Nothing
    End Sub
End Class
Public Class PlayerShit
    Public Shared fuel As Double = 100
    Public Shared fuelmax As Double = 100
    Public Shared fueltype As Integer = 0
    Public Shared consumption As Double = 0.05
    Public Shared HP As Single = 100.0F
    Public Shared HPmax As Single = 100.0F
    Public Shared probes As Integer = 6
    Public Shared maxsped As Single = 3.0F
    Public Shared GalaxySped As Single = 1.0F
    Public Shared Thrust As Single = 0.2F
    Public Shared ShipFuel As Single = 10000.0F
    Public Shared ShipFuelmax As Single = 10000.0F
    Public Shared Missile As Integer = 5
    Public Shared Damage As Single = 1.0F
    Public Shared Moneys As Integer = 100
    Public Shared Upgrades(24) As Boolean
    Public Shared EngineType As Integer = 0
    Public Shared Weapon As Integer = 0
    Public Shared Parachutu As Double = 0.1
    Public Shared Ores(200) As Integer
    Public Shared energy As Double = 320.0
    Public Shared emax As Integer = 300
    Public Shared HasFloatie As Boolean = False
    Public Shared Chargerate As Single = 1.0F
    Public Shared MiningMult As Single = 1.0F
    Public Shared UsageRate As Single = 0.1F
    Public Shared InvOpen As Boolean = False
    Public Shared ore As Double = 0.0
    Public Shared HALP As Boolean = False
    Public Shared Hints As Boolean = True
    Public Shared Achievements(100) As Integer
    ''' <summary>
    ''' Mirrors the field initializers above value for value, so a changed starting value needs
    ''' editing in both places; Hints is not touched and keeps its value across a reset.
    ''' </summary>
    Public Shared Sub Reset()
        fuel = 100.0
        fuelmax = 100.0
        fueltype = 0
        consumption = 0.05
        HP = 100.0F
        HPmax = 100.0F
        probes = 6
        maxsped = 3.0F
        GalaxySped = 1.0F
        Thrust = 0.2F
        ShipFuel = 10000.0F
        ShipFuelmax = 10000.0F
        Missile = 5
        Damage = 1.0F
        Moneys = 100
        ' Upgrades(24), Ores(200) and Achievements(100) declare upper bounds, giving 25, 201 and
        ' 101 elements; looping to Length - 1 clears each one.
        For q = 0 To PlayerShit.Upgrades.Length - 1
            PlayerShit.Upgrades(q) = False
        Next
        PlayerShit.EngineType = 0
        PlayerShit.Weapon = 0
        PlayerShit.Parachutu = 0.1
        For q = 0 To Ores.Length - 1
            Ores(q) = 0
        Next
        PlayerShit.energy = 320.0
        PlayerShit.emax = 300
        PlayerShit.HasFloatie = False
        PlayerShit.Chargerate = 1.0F
        PlayerShit.MiningMult = 1.0F
        PlayerShit.UsageRate = 0.1F
        PlayerShit.InvOpen = False
        PlayerShit.ore = 0
        PlayerShit.HALP = False
        For q = 0 To Achievements.Length - 1
            Achievements(q) = 0
        Next
    End Sub
End Class
Public Class Settins
    Public Shared Persistence As Integer
End Class
Public Class Stars
    Public Shared Locations(10000) As Star
    Public Shared mas As Integer = 37
    ''' <summary>
    ''' The handmade stars, in their fixed slots after the Sun, and the galaxy coordinates they sit at.
    ''' </summary>
    Public Shared Handmade() As String = {"Sun", "Alpha Centauri A", "Proxima Centauri", "Kerbol", "Thanatos", "Kalamari", "Proletaria", "Blob", "Bramenia", "Autnagrag"}
    Private Shared HandmadeAt() As Point = {New Point(630, 350), New Point(720, 300), New Point(700, 420), New Point(-900, 1500), New Point(3100, -2400), New Point(-4200, -3000), New Point(5200, 4100), New Point(-6500, 5200), New Point(2300, 7000), New Point(-8200, -7300)}

    ''' <summary>
    ''' Fills Locations with the galaxy of PCInfo.Seed: the handmade stars first, then stars named by
    ''' Name.Create, scattered where the map's crosshair reaches them (loc pans +-11000).
    ''' </summary>
    Public Shared Sub LoadDefaults()
        ' One Random seeded by PCInfo.Seed feeds all 10001 slots in index order, so reordering or
        ' adding a draw changes every later star for the same seed.
        Dim rnd As New Random(PCInfo.Seed)
        For i = 0 To Locations.Length - 1
            Dim st As New Star
            ' Size and colour are drawn for handmade stars too, keeping the sequence aligned;
            ' upper bounds are exclusive, so Size runs 8 to 23 and colour channels reach 255.
            st.Size = rnd.Next(8, 24)
            st.colour = New Color(rnd.Next(180, 256), rnd.Next(150, 256), rnd.Next(120, 256))
            If i < Handmade.Length Then
                st.Name = Handmade(i)
                st.loca = HandmadeAt(i)
                st.Handmade = True
            Else
                st.Name = Name.Create(i, rnd.Next(1, 3)).Trim()
                st.loca = New Point(rnd.Next(-10300, 11600), rnd.Next(-10600, 11300))
                ' Next(0, 100) gives 0 to 99, so only 0 to 7 set Aliens, about 8 stars in 100.
                st.Aliens = rnd.Next(0, 100) < 8
            End If
            Locations(i) = st
        Next
        ' Slot 0 is overwritten after the loop, so its random draws are still consumed and the
        ' stars after it are unchanged.
        Locations(0).Size = 20
        Locations(0).colour = Color.Yellow
    End Sub
End Class
Public Module Globals
    Public Content As Content.ContentManager
    Public Graphics As GraphicsDeviceManager
    Public SpriteBatch As SpriteBatch
    Public GameTime As GameTime
    Public WindowFocused As Boolean
    Public GameSize As Vector2
    Public BackBuffer As RenderTarget2D
End Module
Public Class Input
    Private Shared CurrentKeyState, LastKeyState As KeyboardState

    Public Shared Sub Update()
        ' Must run once per frame: KeyPressed compares this state with the previous one, so a
        ' second call in the same frame would erase a press.
        LastKeyState = CurrentKeyState
        CurrentKeyState = Keyboard.GetState()
    End Sub
    Public Shared Function KeyDown(ByVal key As Keys) As Boolean
        Return CurrentKeyState.IsKeyDown(key)
    End Function

    Public Shared Function KeyPressed(ByVal key As Keys) As Boolean
        ' True only on the first frame a key is held; it stays False until the key is released and
        ' pressed again.
        If CurrentKeyState.IsKeyDown(key) = True And LastKeyState.IsKeyUp(key) = True Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
Public Class Textures
    Public Shared Null As Texture2D
    Public Shared SS As Texture2D
    Public Shared Sub Load()
        Null = Globals.Content.Load(Of Texture2D)("GFX/menuscreen")
        SS = Globals.Content.Load(Of Texture2D)("GFX/planets_sprites")
    End Sub
End Class
Public Class Game1
    Inherits Microsoft.Xna.Framework.Game

    Private ScreenManager As ScreenManager
    ''' <summary>
    ''' Update checks this flag, calls Synch once and clears it, so the setting change happens
    ''' inside the game loop.
    ''' </summary>
    Public Shared Change As Boolean = False
    Sub New()
        Globals.Graphics = New GraphicsDeviceManager(Me)
        Content.RootDirectory = "Content"
    End Sub
    Public Sub Synch()
        ' Vsync and fixed time step are switched together, so with vsync off Update also runs as
        ' fast as the loop allows.
        If Globals.Graphics.SynchronizeWithVerticalRetrace = True Then
            Globals.Graphics.SynchronizeWithVerticalRetrace = False
            Me.IsFixedTimeStep = False
        Else
            Globals.Graphics.SynchronizeWithVerticalRetrace = True
            Me.IsFixedTimeStep = True
        End If
        Globals.Graphics.ApplyChanges()
    End Sub
    Protected Overrides Sub LoadContent()
        Globals.SpriteBatch = New SpriteBatch(GraphicsDevice)
        Globals.Content = Content
        ' The render target stays 1280 by 720 whatever the window size; Textures.Load reads
        ' Globals.Content, so the assignment above must come first.
        GameSize = New Vector2(1280, 720)
        BackBuffer = New RenderTarget2D(GraphicsDevice, 1280, 720)
        Globals.Graphics.PreferredBackBufferWidth = 1280
        Globals.Graphics.PreferredBackBufferHeight = 720
        Globals.Graphics.ApplyChanges()
        Fonts.Load()
        Textures.Load()
        Me.ScreenManager = New ScreenManager
        ScreenManager.AddScreen(New Notice)
    End Sub
    Protected Overrides Sub Update(ByVal gameTime As GameTime)
        If Change = True Then
            Synch()
            Change = False
        End If
        MyBase.Update(gameTime)
        Globals.WindowFocused = Me.IsActive
        Globals.GameTime = gameTime
        ' Screens handle input before Input.Update polls, so they act on the keyboard state
        ' captured at the end of the previous Update.
        Me.ScreenManager.Update()
        Input.Update()
    End Sub
    Protected Overrides Sub Draw(ByVal gameTime As GameTime)
        Globals.Graphics.GraphicsDevice.SetRenderTarget(Globals.BackBuffer)
        GraphicsDevice.Clear(Color.Black)
        MyBase.Draw(gameTime)
        Me.ScreenManager.Draw()
        ' Switching back to the window's back buffer, then stretching BackBuffer over the full
        ' viewport, scales the 1280 by 720 image to any window size without keeping its aspect.
        Globals.Graphics.GraphicsDevice.SetRenderTarget(Nothing)
        Globals.SpriteBatch.Begin(SpriteSortMode.Immediate, BlendState.AlphaBlend, SamplerState.PointClamp, _
                                  DepthStencilState.Default, RasterizerState.CullNone)
        Globals.SpriteBatch.Draw(Globals.BackBuffer, New Rectangle(0, 0, Globals.Graphics.GraphicsDevice.Viewport.Width, Globals.Graphics.GraphicsDevice.Viewport.Height), Color.White)
        Globals.SpriteBatch.End()
    End Sub
End Class

Module Program
    <STAThread()> _
    Public Sub Main(ByVal args As String())
        ' Using disposes the game once Run returns; Soundz.Sound.Initialize receives the game
        ' before the loop starts.
        Using game As New Game1()
            Soundz.Sound.Initialize(game)
            game.Run()
        End Using
    End Sub
End Module

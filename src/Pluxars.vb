Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Graphics
Public Class Pluxars

    Public Location As Point
    Public LouX As Double
    Public Louy As Double
    Public Size As Int32
    Public VVEL As Single = 1
    Public HVEL As Single = 1
    Public Colour As Color
    Public Index As Integer
    Public Dead As Boolean = False
    Public killing As Boolean = True
    Sub Logik()
        Dim FX, FY As Double
        Dim Gravitational As Double
        Dim distance As Int32
        For i = 0 To Atoms.Bodies.Length - 1
            ' Skips its own Index and any dead body. Dead is rechecked on every pass, so a body that
            ' dies mid-loop stops pulling and merging for the rest of it.
            If Index <> i And Dead = False And Atoms.Bodies(i).Dead = False Then

                'DETERMINE DISTANCE
                distance = Math.Sqrt((Atoms.Bodies(i).LouX - LouX) ^ 2 + (Atoms.Bodies(i).Louy - Louy) ^ 2)
                'DESTRUCTION MATRIX
                If distance < Size / 3 And killing = True And LouX > 10 Then

                    ' The smaller body dies and the survivor gains the square root of its size, so
                    ' a loser of size 16 adds 4. On equal sizes the other body dies. No merging
                    ' happens while LouX is 10 or less.
                    If Size < Atoms.Bodies(i).Size Then
                        Dead = True
                        Atoms.Bodies(i).Size += Math.Sqrt(Size)

                    Else

                        Atoms.Bodies(i).Dead = True
                        Size += Math.Sqrt(Atoms.Bodies(i).Size)

                    End If
                End If
                ' Sizes 201 to 209 snap to 200, 210 to 215 snap to 212, and anything above 215
                ' kills the body.
                If Size > 200 Then
                    If Size > 215 Then
                        Dead = True
                    Else
                        If Size < 210 Then Size = 200 Else Size = 212
                    End If
                End If
                Dim dx, dy As Double
                'DEFINE VARIABLES AND VECTOR
                dx = Math.Abs(Atoms.Bodies(i).LouX - LouX)
                dy = Math.Abs(Atoms.Bodies(i).Louy - Louy)
                ' distance is an Int32, so a distance under 0.5 rounds to 0 and this gives
                ' Infinity or NaN, which the velocity checks below absorb. Sizes 10 and 20 at
                ' distance 100 give 6.674*200/1000, about 1.33.
                Gravitational = 6.674 * (Atoms.Bodies(i).Size * Size) / distance ^ 1.5
                ' The force is split so FX + FY equals Gravitational, the larger part along the
                ' longer side: dx=2, dy=8 gives FX=0.125G and FY=0.875G, and dx equal to dy gives
                ' half each.
                If dx / dy < 1 Then
                    'V = A +  B - VECTOR DIMENSIONS
                    FX = (Gravitational * dx / dy) / 2
                    FY = Gravitational - FX
                Else
                    FY = (Gravitational / (dx / dy)) / 2
                    FX = Gravitational - FY
                End If
                'FORCE DIRECTION INTO X AND Y VECTOR
                If LouX > Atoms.Bodies(i).LouX Then
                    HVEL = HVEL - FX
                Else
                    HVEL = HVEL + FX
                End If
                If Louy > Atoms.Bodies(i).Louy Then
                    VVEL = VVEL - FY
                Else
                    VVEL = VVEL + FY
                End If
            End If
        Next
        'LOUX & LOUY------------------------
        If Double.IsInfinity(VVEL) = False And Double.IsNaN(VVEL) = False Then
            ' Larger bodies move less per step: Size 4 divides by 8, so VVEL 2 moves 2.5 px.
            Louy += (VVEL * 10) / Size ^ 1.5
        Else
            ' A non-finite velocity is replaced rather than applied, so the position never becomes
            ' Infinity or NaN from it.
            Louy += 1
            VVEL = -1
        End If

        If Double.IsInfinity(HVEL) = False And Double.IsNaN(HVEL) = False Then
            LouX += (HVEL * 10) / Size ^ 1.5
        Else
            LouX += 1
            HVEL = -1
        End If

        ' Position is clamped to 1-1279 by 1-699. A bounce leaves at speed 1 from the left or top
        ' edge and at speed 2 from the right or bottom edge.
        If LouX < 0 Then
            LouX = 1
            HVEL = 1
        End If
        If LouX > 1280 Then
            LouX = 1279
            HVEL = -2
        End If
        If Louy < 0 Then
            Louy = 1
            VVEL = 1
        End If
        If Louy > 700 Then
            Louy = 699
            VVEL = -2
        End If

        ' Point holds integers, so the drawn position is LouX and Louy rounded.
        Location.X = LouX
        Location.Y = Louy

    End Sub

End Class

''' <summary>
''' Supplies canned speech for a Blob character through one shared function that picks a three-line
''' greeting from a random number drawn by Randomz.GetRandom. It holds no fields or state, so calls
''' need no instance, no setup and no set order.
''' </summary>
Public Class Blob_Speech


    ''' <summary>
    ''' Returns one of six random greetings, each three lines joined with vbNewLine.
    ''' </summary>
    Public Shared Function Sellin() As String
        ' Each call draws a fresh number, so the same greeting can come back twice in a row. The
        ' choice depends only on that number.
        Select Case Randomz.GetRandom(0, 6)
            Case 0
                ' The & and _ continuations build one string, and vbNewLine places the two line
                ' breaks at fixed points rather than wrapping by width.
                Return "Well hello there! I am Blob! Are you looking to trade with me? I can provide the best" & vbNewLine & _
                "goods in the galaxy! Provided you have the right materials to trade me for those goods" & vbNewLine & _
                "and are ready to give those materials up. If you are looking for Ouranosium I have 0."
            Case 1
                Return "I have a lot of ores in stock, if you're looking to trade with me and give me something" & vbNewLine & _
                "in return. No stone though, we Blobs' don't like stone. It's much too rigid and dense" & vbNewLine & _
                "much like our predators were before we ran them into extinction."
            Case 2
                Return "Purple stars are my favorite type of star! What is yours? You probably like the Yellow" & vbNewLine & _
                "ones, huh? Or perhaps you much prefer stars of the Red or Orange variety considering" & vbNewLine & _
                "your dedication to your home planet."
            Case 3
                Return "Human! So good to see one of your kind. There aren't many of you out here, you need to" & vbNewLine & _
                "colonize more planets. I hear Green stars are some of the most often stars that are" & vbNewLine & _
                "available for colonization. No one likes Green stars, did you even know they existed?"
            Case 4
                Return "We believe in the great Blob in the sky that will one day let the Blobs have the whole" & vbNewLine & _
                "Universe to themselves. All praise The Great Blob and their superior DNA that was given" & vbNewLine & _
                "to the mighty Blob race! The silly Ourti don't believe in anything, or so they say."
            ' Case Else catches any value other than 0 to 4, so a line is always returned whatever
            ' range GetRandom yields.
            Case Else
                ' A result of 5 matches no numbered case, so this branch supplies the sixth
                ' greeting.
                Return "It's awfully lonely in the universe, when do you think more aliens will join us all at" & vbNewLine & _
                "the trade center? Djelv predict we have to wait 800 years more. Or was it 100 years?" & vbNewLine & _
                "Either way, who knows how odd these 'Other Aliens' will be."
        End Select
    End Function

End Class

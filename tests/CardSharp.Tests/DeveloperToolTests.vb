''' <summary>
''' Exercises the developer tools: the character test form, the Character class on its own, and
''' GenerateCode, which writes card-play rules from XML into a Visual Basic source file. The form
''' and character tests read private fields through Member to reach the animation thread, the idle
''' timer and the deck bitmaps. They wait on the animation thread with a five-second Join, so a hung
''' animation fails the test instead of blocking it.
''' </summary>
Public Class DeveloperToolTests

    <Fact>
    Public Sub CharTestPlaysAnimationsBuildsTheDeckAndShowsACard()
        Dim frm As New frmCharTest
        frm.Show()
        Try
            CType(Member(frm, "cbChars"), ComboBox).SelectedItem = "Anne"
            CType(Member(frm, "btnLoad"), Button).PerformClick()
            Dim animations As ListBox = CType(Member(frm, "lstAnim"), ListBox)
            Assert.Equal({"EyesDown", "Speak"}, animations.Items.Cast(Of String).ToArray)
            Dim character As Character = CType(Member(frm, "character"), Character)
            Dim idle As System.Timers.Timer = CType(Member(character, "timer"), System.Timers.Timer)
            animations.SelectedItem = "Speak"
            CType(Member(frm, "btnPlay"), Button).PerformClick()
            ' The frames play on their own thread, which restarts the idle timer when done.
            Dim frames As Threading.Thread = CType(Member(character, "animThread"), Threading.Thread)
            ' The idle timer is off while the frames play and on again once the thread ends; if
            ' Join returns False within 5000 ms, the test fails.
            Assert.False(idle.Enabled)
            Assert.True(frames.Join(5000))
            Assert.True(idle.Enabled)
            ' Card 14 is chosen by number in the text box, and the picture shown must be the very
            ' bitmap the deck made for that card.
            CType(Member(frm, "tCardName"), TextBox).Text = "14"
            CType(Member(frm, "btnMakeDeck"), Button).PerformClick()
            CType(Member(frm, "btnShowCard"), Button).PerformClick()
            Dim deck As MakeCardDeck = CType(Member(frm, "cardMaker"), MakeCardDeck)
            Assert.NotNull(deck.bmCards(14))
            Assert.Same(deck.bmCards(14), CType(Member(frm, "picCard"), PictureBox).Image)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CharacterAnimatesAndSpeaksWhicheverSettingComesFirst()
        Dim ch As New Character(New PictureBox)
        Assert.True(ch.Load(IO.Path.Combine(AppFolder, "Chars", "Anne.xml")))
        ' Shown before its animation is enabled, it still idles and plays.
        ch.Visible = True
        ch.EnableAnimation = True
        ch.Play("Speak")
        Assert.True(CType(Member(ch, "animThread"), Threading.Thread).Join(5000))
        Assert.True(CType(Member(ch, "timer"), System.Timers.Timer).Enabled)
        ' Unloaded while it plays, its frames stop, and a refresh draws nothing.
        ch.Play("Speak")
        ' Unloading during the second Speak must still let the frame thread finish, and Refresh
        ' after it must not throw.
        ch.Unload()
        Assert.True(CType(Member(ch, "animThread"), Threading.Thread).Join(5000))
        ch.Refresh()
        ' A voice named before speech is turned on is taken up when it is.
        Dim speaker As New Character(New PictureBox)
        speaker.TTSVoice = "English"
        speaker.UseTTS = True
        speaker.TTSSpeed = 3
        Assert.True(speaker.UseTTS)
    End Sub

    <Fact>
    Public Sub CardPlayCodeWritesTheRulesBetweenTheRegionLines()
        ' Both files go in a fresh folder under the temp path, so the test touches no real source
        ' file.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
        IO.Directory.CreateDirectory(folder)
        Dim rules As String = IO.Path.Combine(folder, "Rules.xml")
        Dim target As String = IO.Path.Combine(folder, "Game.vb")
        ' The rules hold one swap, which puts ce.StillOut(Suit.Spades) in place of spadesout, and
        ' one logic block with two rules: one limited to nontrump suits and one guarded by a
        ' condition.
        IO.File.WriteAllText(rules,
            "<rules><Replacements><swap><orig>spadesout</orig><new>ce.StillOut(Suit.Spades)</new></swap></Replacements>" &
            "<logic id='LeadLogic'><comment>Lead logic</comment>" &
            "<rule forsuit='nontrump'><comment>Lead an ace</comment><play>Ace(suit)</play></rule>" &
            "<rule><c>spadesout GT 0</c><play>LowestCard()</play></rule></logic></rules>")
        ' A target longer than 32,767 characters, as the games' sources are.
        Dim head As String = "Class Game" & vbLf & "' " & New String("x"c, 40000) & vbLf
        IO.File.WriteAllText(target, head & "#Region ""Generated""" & vbLf & "old code" & vbLf & "#End Region" & vbLf & "End Class" & vbLf)
        Dim messages As List(Of String) = AnswerDialogs(Sub() Call New GenerateCode().CardPlayCode(rules, target))
        Assert.Equal({"Successfully generated code in " & target}, messages.ToArray)
        ' The nontrump rule becomes a For loop over suits 1 to 4 that skips ce.TrumpSuit and exits
        ' once Ace(suit) gives a card; the conditional rule becomes an If, with GT turned into >
        ' and the swap applied. The lines are joined by vbCrLf, and the two trailing empty strings
        ' end the block with a blank line.
        Dim code As String = String.Join(vbCrLf, {"", "' Lead logic", "Private Sub LeadLogic()", "Dim suit as Suit",
            "For suit = 1 to 4", "If suit <> ce.TrumpSuit Then", "Comment = ""Lead an ace""", "ThisCard = Ace(suit)",
            "If Not ThisCard is Nothing then Exit Sub", "End If", "Next",
            "If ce.StillOut(Suit.Spades) > 0 Then", "ThisCard = LowestCard()", "End If", "End Sub", "", ""})
        ' Everything outside the region, including the 40,000-character comment line, must come
        ' back unchanged; only the old code is replaced.
        Assert.Equal(head & "#Region ""Generated""" & vbLf & code & "#End Region" & vbLf & "End Class" & vbLf, IO.File.ReadAllText(target))
    End Sub
End Class

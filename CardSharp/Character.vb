Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.Xml
Imports ClassLibrary
Imports System.Timers
Imports System.IO
Imports SpeechLib

Public Class Character
    Private GL As GenLib
    Private defnDoc As New XmlDocument()
    Public root As XmlElement

    Private pName As String
    Private pEnableAnimation As Boolean
    Private pUseTTS As Boolean
    Private pTTSVoice As String
    ''' <summary>
    ''' Rate passed to the SAPI voice; 0 is the normal speaking rate, and SAPI accepts -10 to
    ''' 10.
    ''' </summary>
    Private pTTSSpeed As Short = 0
    Private pPicture As PictureBox
    Private pVisible As Boolean
    Private pWidth As Short
    Private pHeight As Short

    Private baseImg, bm As Bitmap
    Private gr As Graphics
    Private bmBack As Bitmap
    Private basePath As String
    Private Voice As SpVoice

    ''' <summary>
    ''' The frame the animation thread is drawing; it is walked through the sibling elements of
    ''' currAnimNode.
    ''' </summary>
    Private currFrameNode As XmlElement
    Private currAnimNode As XmlElement
    Private loopCnt As Short
    ''' <summary>
    ''' Elapsed fires on a thread-pool thread after each 10-second interval. The handler turns
    ''' the timer off, and it stays off until an animation finishes.
    ''' </summary>
    Private WithEvents timer As System.Timers.Timer

    ''' <summary>
    ''' Number of the current "Idle" state; idleStart marks when that level began, so PlayState
    ''' can move to the next level after four minutes.
    ''' </summary>
    Private idleLevel As Short
    Private idleStart As DateTime
    Private rnd As New Random

    Private animThread As Thread
    ''' <summary>
    ''' Set when the voice or speed changes, and cleared by a successful Load; Save writes the
    ''' definition back only while it is set.
    ''' </summary>
    Private modified As Boolean
    ''' <summary>
    ''' Stays empty until a Load succeeds, which keeps Save from writing anywhere before then.
    ''' </summary>
    Private defnPath As String = ""

    Public Property Name() As String
        Get
            Name = pName
        End Get
        Set(ByVal Value As String)
            pName = Value
        End Set
    End Property

    Public Property EnableAnimation() As Boolean
        Get
            EnableAnimation = pEnableAnimation
        End Get
        Set(ByVal Value As Boolean)
            pEnableAnimation = Value
            ' Enabling animation on a shown character starts idling, as showing it does.
            If pEnableAnimation And pVisible Then InitiateIdling()
        End Set
    End Property

    Public Property UseTTS() As Boolean
        Get
            UseTTS = pUseTTS
        End Get
        Set(ByVal Value As Boolean)
            pUseTTS = Value
            If pUseTTS Then SetVoice(pTTSVoice)
        End Set
    End Property

    Public Property TTSVoice() As String
        Get
            TTSVoice = pTTSVoice
        End Get
        Set(ByVal Value As String)
            pTTSVoice = Value
            ' The new voice takes effect now only when TTS is on; otherwise it is just stored
            ' and later written by Save.
            If pUseTTS Then SetVoice(pTTSVoice)
            modified = True
        End Set
    End Property

    Public Property TTSSpeed() As Short
        Get
            TTSSpeed = pTTSSpeed
        End Get
        Set(ByVal Value As Short)
            pTTSSpeed = Value
            ' Voice exists only if SetVoice has run, which happens whenever TTS is turned on, so
            ' the rate is applied only in that case.
            If pUseTTS Then Voice.Rate = pTTSSpeed
            modified = True
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Visible = pVisible
        End Get
        Set(ByVal Value As Boolean)
            pVisible = Value
            If Not (pPicture Is Nothing) Then pPicture.Visible = Value
            ' Showing the character with animation on starts a fresh idle cycle at level 0;
            ' hiding it only stops the timer.
            If pVisible Then
                If pEnableAnimation Then InitiateIdling()
            Else
                If Not (timer Is Nothing) Then timer.Enabled = False
            End If
        End Set
    End Property

    Public ReadOnly Property Picture() As PictureBox
        Get
            Picture = pPicture
        End Get
    End Property

    Public ReadOnly Property Defn() As XmlDocument
        Get
            Defn = defnDoc
        End Get
    End Property

    ''' <summary>
    ''' Animation stays off until the caller enables it, so Play does nothing right after
    ''' construction.
    ''' </summary>
    Public Sub New(ByVal pic As PictureBox)
        pPicture = pic
        pEnableAnimation = False
    End Sub

    ''' <summary>
    ''' Returns True only when the definition, its Image element and the sprite sheet all load;
    ''' any exception makes the result False.
    ''' </summary>
    Public Function Load(ByVal defnFile As String) As Boolean
        Dim elt As XmlElement

        Try
            'Get all the necessary information
            defnDoc.Load(defnFile)
            root = defnDoc.DocumentElement
            pName = GetNodeText(root, "Name")

            elt = root.SelectSingleNode("Image")
            ' Image is the only required element; without it the character cannot be drawn.
            If elt Is Nothing Then Return False

            basePath = System.IO.Path.GetDirectoryName(defnFile.Replace("\", "/"))
            ' The sprite sheet path is resolved relative to the folder holding the definition
            ' file.
            baseImg = Image.FromFile((basePath & "\" & GetAttrib(elt, "src")).Replace("\", "/"))
            pWidth = GetNumAttrib(elt, "width")
            pHeight = GetNumAttrib(elt, "height")

            ' The background must exist before DrawBaseImage, which paints it first.
            CreateBackground()

            'Then create bitmap, set image
            bm = New Bitmap(pWidth, pHeight)
            gr = Graphics.FromImage(bm)
            DrawBaseImage()

            ' A loaded character starts hidden, so the caller must set Visible to show it and
            ' start idling.
            pPicture.Visible = False
            pVisible = False

            elt = root.SelectSingleNode("TTS")
            If Not (elt Is Nothing) Then
                pUseTTS = GetBoolAttrib(elt, "use")
                pTTSVoice = GetAttrib(elt, "voice")
                If pUseTTS Then SetVoice(pTTSVoice)
                ' Speed is optional; without the attribute the rate stays at its current
                ' value, 0 unless changed earlier.
                If elt.HasAttribute("speed") Then
                    pTTSSpeed = GetNumAttrib(elt, "speed")
                    If pUseTTS Then Voice.Rate = pTTSSpeed
                End If
            End If

            ' Applying the stored voice and speed above counts as the loaded state, not as a
            ' change to save.
            modified = False
            defnPath = defnFile
            Return True
        Catch ex As Exception
            Load = False
            pVisible = False
        End Try
    End Function

    ''' <summary>
    ''' Stops idling and any running animation and drops the composed bitmap; the PictureBox keeps
    ''' showing whatever image it last received.
    ''' </summary>
    Public Sub Unload()
        If Not (timer Is Nothing) Then timer.Enabled = False
        If Not (animThread Is Nothing) Then
            If animThread.IsAlive Then animThread.Abort()
        End If
        bm = Nothing
    End Sub

    Public Sub Refresh()
        If Not (bm Is Nothing) Then DrawBaseImage()
    End Sub

    ''' <summary>
    ''' fromState is True only when an idle state starts the animation, so idle progress
    ''' survives; any other call resets idling to level 0.
    ''' </summary>
    Public Sub Play(ByVal anim As String, Optional ByVal fromState As Boolean = False)
        If root Is Nothing Then Exit Sub
        ' Nothing plays while the character is hidden or animation is off.
        If Not (pEnableAnimation = True And pVisible = True) Then Exit Sub

        'Get needed animation data from character definition XML
        currAnimNode = root.SelectSingleNode("Animation[@name='" & anim & "']")
        If currAnimNode Is Nothing Then Exit Sub

        ' The timer stays off while the animation runs; DoTheAnimation turns it back on when
        ' it finishes.
        timer.Enabled = False

        Refresh()

        ' Number of passes through the frames; for example, loop="3" draws the frames three
        ' times, and 0 or 1 draws them once.
        loopCnt = GetNumAttrib(currAnimNode, "loop")
        'Reset idling parameters
        If Not fromState Then
            idleLevel = 0
            idleStart = Now
        End If

        'Do it!
        If Not (animThread Is Nothing) Then
            If animThread.IsAlive Then animThread.Abort()
        End If

        animThread = New Thread(AddressOf DoTheAnimation)
        animThread.Start()
    End Sub

    ''' <summary>
    ''' Speaking happens on the calling thread.
    ''' </summary>
    Public Sub Speak(ByVal txt As String)
        If Not pUseTTS Then Exit Sub
        Voice.Speak(txt)
    End Sub

    ''' <summary>
    ''' Picks the first installed voice whose description contains voiceName, ignoring case. An
    ''' empty name matches the first voice because IndexOf("") is 0. If no description matches,
    ''' the current voice stays.
    ''' </summary>
    Public Sub SetVoice(ByVal voiceName As String)
        Dim token As SpObjectToken

        Try
            If Voice Is Nothing Then Voice = New SpVoice()

            'Errors are possible if there is no TTS engine installed on the computer
            If Voice.GetVoices("", "").Count = 0 Then
                pUseTTS = False
                pTTSVoice = ""
                Exit Sub
            End If

            For Each token In Voice.GetVoices("", "")
                If token.GetDescription().ToLower.IndexOf(voiceName.ToLower) >= 0 Then
                    Voice.Voice = token
                    Exit For
                End If
            Next
        Catch ex As Exception
            pUseTTS = False
            pTTSVoice = ""
        End Try
    End Sub

    ''' <summary>
    ''' Only an existing TTS element is updated; a definition without one is saved unchanged.
    ''' </summary>
    Public Sub Save()
        Dim ttsElt As XmlElement

        If Not modified Or (defnPath = "") Then Exit Sub
        ttsElt = root.SelectSingleNode("TTS")
        If Not (ttsElt Is Nothing) Then
            ttsElt.SetAttribute("voice", pTTSVoice)
            ttsElt.SetAttribute("speed", pTTSSpeed)
        End If

        defnDoc.Save(defnPath)
    End Sub

    ''' <summary>
    ''' Draws the background, then the sheet's top-left pWidth by pHeight area as the resting
    ''' pose, and shows the result.
    ''' </summary>
    Private Sub DrawBaseImage()
        Dim imgRect As New Rectangle(0, 0, bm.Width, bm.Height)

        ' The animation thread and the timer or UI thread take turns on the one bitmap.
        SyncLock Me
            gr.DrawImage(bmBack, 0, 0)
            gr.DrawImage(baseImg, imgRect, imgRect, GraphicsUnit.Pixel)
            pPicture.Image = bm
        End SyncLock
        pPicture.BorderStyle = BorderStyle.Fixed3D
    End Sub

    ''' <summary>
    ''' Each call replaces the timer with a new one, which the WithEvents field hooks to
    ''' timer_Elapsed.
    ''' </summary>
    Private Sub InitiateIdling()
        'Set the character into the first idling state, and initiate the timer
        If Not (timer Is Nothing) Then timer.Dispose()
        timer = New System.Timers.Timer()
        idleLevel = 0
        idleStart = Now
        timer.Interval = 10000
        timer.Enabled = True
    End Sub

    ''' <summary>
    ''' An empty id means "current idle state". For example, at idleLevel 0 with more than 240
    ''' seconds since idleStart, Idle1 plays if it exists; otherwise Idle0 plays again and its
    ''' four-minute period restarts.
    ''' </summary>
    Private Sub PlayState(ByVal id As String)
        Dim animName As String
        Dim i, cnt As Short
        Dim elt As XmlElement

        'Find out if we're supposed to get the next idle state
        If id = "" Then
            If DateDiff(DateInterval.Second, idleStart, Now) > 4 * 60 Then
                If Not root.SelectSingleNode("State[@name = 'Idle" & idleLevel + 1 & "']") Is Nothing Then idleLevel += 1
                idleStart = Now
            End If
            id = "Idle" & idleLevel
        End If

        'Play the state
        elt = root.SelectSingleNode("State[@name = '" & id & "']")
        If elt Is Nothing Then Exit Sub

        'Choose among multiple animations to play, if desired
        cnt = elt.ChildNodes.Count
        If cnt = 0 Then Exit Sub

        ' Next's upper bound is exclusive, so with 3 child animations i is 0, 1 or 2.
        If cnt > 1 Then
            i = rnd.Next(0, cnt)
        Else
            i = 0
        End If
        animName = elt.ChildNodes(i).InnerText

        Play(animName, True)
    End Sub

    ''' <summary>
    ''' Runs on animThread. It draws each frame element onto bm and pushes it to the PictureBox,
    ''' then restarts the idle timer when all passes are done.
    ''' </summary>
    Private Sub DoTheAnimation()
        Dim ms As Integer
        Dim srect, drect As Rectangle
        Dim pt As Point

        currFrameNode = currAnimNode.FirstChild
        Do
            ' After the last frame, the resting pose is drawn again before the loop count
            ' decides whether to restart from the first frame.
            If (currFrameNode Is Nothing) Then
                'End of the animation, may have to loop
                DrawBaseImage()
                loopCnt -= 1
                If loopCnt <= 0 Then Exit Do
                currFrameNode = CType(currAnimNode.FirstChild, XmlElement)
            End If

            ' srect selects the frame's area in the sprite sheet, and "at" places a same-size
            ' area on the composed image.
            srect = GetRectAttrib(currFrameNode, "srect")
            pt = GetPointAttrib(currFrameNode, "at")
            drect = New Rectangle(pt.X, pt.Y, srect.Width, srect.Height)

            SyncLock Me
                'Do we reset the background image?
                If GetBoolAttrib(currFrameNode, "clear") Then
                    gr.DrawImage(bmBack, drect, drect, GraphicsUnit.Pixel)
                End If

                gr.DrawImage(baseImg, drect, srect, GraphicsUnit.Pixel)
                pPicture.Image = bm
            End SyncLock

            'Suspend the thread for "duration" milliseconds
            ms = GetNumAttrib(currFrameNode, "duration")
            ' A zero duration ends the thread here without re-enabling the timer, so idling
            ' pauses until something calls Play again.
            If ms = 0 Then Exit Sub

            Thread.Sleep(ms)
            If currFrameNode Is Nothing Then Exit Do
            currFrameNode = CType(currFrameNode.NextSibling, XmlElement)
        Loop

        'We're done
        timer.Interval = 10000
        timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds the fixed backdrop that frames with "clear" and DrawBaseImage paint over.
    ''' </summary>
    Private Sub CreateBackground()
        Dim gr As Graphics
        Dim br As LinearGradientBrush
        Dim r As Rectangle

        bmBack = New Bitmap(pWidth, pHeight)
        gr = Graphics.FromImage(bmBack)

        ' The gradient endpoints are fixed, independent of the character size; the brush
        ' repeats the gradient beyond them.
        br = New LinearGradientBrush(New Point(51, 0), New Point(51, 124), Color.Cornsilk, Color.MidnightBlue)
        r = New Rectangle(0, 0, pWidth, pHeight)
        gr.FillRectangle(br, r)
        br.Dispose()
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' The timer is turned off before PlayState so it cannot fire again while the chosen
    ''' animation is starting.
    ''' </summary>
    Private Sub timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timer.Elapsed
        timer.Enabled = False
        PlayState("")
    End Sub
End Class

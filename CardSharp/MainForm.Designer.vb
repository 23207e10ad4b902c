Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActNewGame As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActHint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActTakeBack As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewScores As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewAllCards As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpRules As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents ShowBox As AxSHDocVw.AxWebBrowser
    Friend WithEvents mnuViewTricks As System.Windows.Forms.MenuItem
    Friend WithEvents Sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbImages As System.Windows.Forms.ImageList
    Friend WithEvents Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbNewGame As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbUndo As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbHint As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbScores As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbTricks As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsGenCode As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActRestart As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuViewAnal As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents panMain As System.Windows.Forms.Panel
    Friend WithEvents panSide As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Table As System.Windows.Forms.Panel
    Friend WithEvents BrowserAnal As AxSHDocVw.AxWebBrowser
    Friend WithEvents tbLoad As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuViewWinners As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActNewHand As System.Windows.Forms.MenuItem
    Friend WithEvents mnuActComputer As System.Windows.Forms.MenuItem
    Friend WithEvents panScores As System.Windows.Forms.Panel
    Friend WithEvents mnuFileLoad As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewToolbar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpGen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWebSite As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGenPref As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnuGamePref As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRegister As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBuyNow As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.StatusBar = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuFileSave = New System.Windows.Forms.MenuItem
        Me.mnuFileLoad = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuActions = New System.Windows.Forms.MenuItem
        Me.mnuActNewGame = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuActNewHand = New System.Windows.Forms.MenuItem
        Me.mnuActRestart = New System.Windows.Forms.MenuItem
        Me.mnuActHint = New System.Windows.Forms.MenuItem
        Me.mnuActTakeBack = New System.Windows.Forms.MenuItem
        Me.mnuActComputer = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuViewScores = New System.Windows.Forms.MenuItem
        Me.mnuViewTricks = New System.Windows.Forms.MenuItem
        Me.mnuViewAllCards = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuViewAnal = New System.Windows.Forms.MenuItem
        Me.mnuViewWinners = New System.Windows.Forms.MenuItem
        Me.mnuViewToolbar = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuToolsGenCode = New System.Windows.Forms.MenuItem
        Me.mnuGenPref = New System.Windows.Forms.MenuItem
        Me.mnuGamePref = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpGen = New System.Windows.Forms.MenuItem
        Me.mnuHelpRules = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuRegister = New System.Windows.Forms.MenuItem
        Me.mnuWebSite = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.mnuBuyNow = New System.Windows.Forms.MenuItem
        Me.ToolBar = New System.Windows.Forms.ToolBar
        Me.tbNewGame = New System.Windows.Forms.ToolBarButton
        Me.Sep1 = New System.Windows.Forms.ToolBarButton
        Me.tbLoad = New System.Windows.Forms.ToolBarButton
        Me.tbSave = New System.Windows.Forms.ToolBarButton
        Me.tbSep2 = New System.Windows.Forms.ToolBarButton
        Me.tbUndo = New System.Windows.Forms.ToolBarButton
        Me.tbHint = New System.Windows.Forms.ToolBarButton
        Me.Sep2 = New System.Windows.Forms.ToolBarButton
        Me.tbScores = New System.Windows.Forms.ToolBarButton
        Me.tbTricks = New System.Windows.Forms.ToolBarButton
        Me.tbSep3 = New System.Windows.Forms.ToolBarButton
        Me.tbImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ShowBox = New AxSHDocVw.AxWebBrowser
        Me.panMain = New System.Windows.Forms.Panel
        Me.Table = New System.Windows.Forms.Panel
        Me.panScores = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.panSide = New System.Windows.Forms.Panel
        Me.BrowserAnal = New AxSHDocVw.AxWebBrowser
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ShowBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panMain.SuspendLayout()
        Me.Table.SuspendLayout()
        Me.panSide.SuspendLayout()
        CType(Me.BrowserAnal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusBar
        '
        Me.StatusBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar.Location = New System.Drawing.Point(0, 515)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.StatusBar.ShowPanels = True
        Me.StatusBar.Size = New System.Drawing.Size(744, 27)
        Me.StatusBar.TabIndex = 1
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.MinWidth = 500
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 500
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.MinWidth = 100
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Width = 160
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuActions, Me.mnuView, Me.mnuTools, Me.mnuHelp, Me.mnuBuyNow})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileOpen, Me.MenuItem2, Me.mnuFileSave, Me.mnuFileLoad, Me.MenuItem4, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Enabled = False
        Me.mnuFileOpen.Index = 0
        Me.mnuFileOpen.Text = "&Select Card Game ..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Enabled = False
        Me.mnuFileSave.Index = 2
        Me.mnuFileSave.Text = "&Save Game ..."
        '
        'mnuFileLoad
        '
        Me.mnuFileLoad.Enabled = False
        Me.mnuFileLoad.Index = 3
        Me.mnuFileLoad.Text = "&Load Game ..."
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 5
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuActions
        '
        Me.mnuActions.Enabled = False
        Me.mnuActions.Index = 1
        Me.mnuActions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuActNewGame, Me.MenuItem3, Me.mnuActNewHand, Me.mnuActRestart, Me.mnuActHint, Me.mnuActTakeBack, Me.mnuActComputer})
        Me.mnuActions.Text = "&Actions"
        '
        'mnuActNewGame
        '
        Me.mnuActNewGame.Index = 0
        Me.mnuActNewGame.Text = "&Start New Game"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        '
        'mnuActNewHand
        '
        Me.mnuActNewHand.Index = 2
        Me.mnuActNewHand.Text = "Play &New Hand"
        Me.mnuActNewHand.Visible = False
        '
        'mnuActRestart
        '
        Me.mnuActRestart.Index = 3
        Me.mnuActRestart.Text = "&Restart Hand"
        '
        'mnuActHint
        '
        Me.mnuActHint.Index = 4
        Me.mnuActHint.Text = "&Hint"
        '
        'mnuActTakeBack
        '
        Me.mnuActTakeBack.Index = 5
        Me.mnuActTakeBack.Text = "&Take Back"
        '
        'mnuActComputer
        '
        Me.mnuActComputer.Index = 6
        Me.mnuActComputer.Text = "Computer Play All"
        Me.mnuActComputer.Visible = False
        '
        'mnuView
        '
        Me.mnuView.Enabled = False
        Me.mnuView.Index = 2
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewScores, Me.mnuViewTricks, Me.mnuViewAllCards, Me.MenuItem1, Me.mnuViewAnal, Me.mnuViewWinners, Me.mnuViewToolbar})
        Me.mnuView.Text = "&View"
        '
        'mnuViewScores
        '
        Me.mnuViewScores.Index = 0
        Me.mnuViewScores.Text = "&Scores"
        '
        'mnuViewTricks
        '
        Me.mnuViewTricks.Index = 1
        Me.mnuViewTricks.Text = "Card &Play"
        '
        'mnuViewAllCards
        '
        Me.mnuViewAllCards.Index = 2
        Me.mnuViewAllCards.Text = "&All Cards"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.Text = "-"
        '
        'mnuViewAnal
        '
        Me.mnuViewAnal.Index = 4
        Me.mnuViewAnal.Text = "&Analysis"
        Me.mnuViewAnal.Visible = False
        '
        'mnuViewWinners
        '
        Me.mnuViewWinners.Index = 5
        Me.mnuViewWinners.Text = "&Winners"
        Me.mnuViewWinners.Visible = False
        '
        'mnuViewToolbar
        '
        Me.mnuViewToolbar.Checked = True
        Me.mnuViewToolbar.Index = 6
        Me.mnuViewToolbar.Text = "Toolbar"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 3
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolsGenCode, Me.mnuGenPref, Me.mnuGamePref})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsGenCode
        '
        Me.mnuToolsGenCode.Index = 0
        Me.mnuToolsGenCode.Text = "Generate Code"
        Me.mnuToolsGenCode.Visible = False
        '
        'mnuGenPref
        '
        Me.mnuGenPref.Index = 1
        Me.mnuGenPref.Text = "General Preferences ..."
        '
        'mnuGamePref
        '
        Me.mnuGamePref.Index = 2
        Me.mnuGamePref.Text = "Game Preferences ..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 4
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpGen, Me.mnuHelpRules, Me.MenuItem7, Me.mnuRegister, Me.mnuWebSite, Me.mnuHelpAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpGen
        '
        Me.mnuHelpGen.Index = 0
        Me.mnuHelpGen.Text = "&General Help ..."
        '
        'mnuHelpRules
        '
        Me.mnuHelpRules.Index = 1
        Me.mnuHelpRules.Text = "&Rules ..."
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "-"
        '
        'mnuRegister
        '
        Me.mnuRegister.Index = 3
        Me.mnuRegister.Text = "&Registration ..."
        '
        'mnuWebSite
        '
        Me.mnuWebSite.Index = 4
        Me.mnuWebSite.Text = "GALDEVIO Software Web Site"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 5
        Me.mnuHelpAbout.Text = "&About ..."
        '
        'mnuBuyNow
        '
        Me.mnuBuyNow.Index = 5
        Me.mnuBuyNow.Text = "&Buy Now"
        '
        'ToolBar
        '
        Me.ToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbNewGame, Me.Sep1, Me.tbLoad, Me.tbSave, Me.tbSep2, Me.tbUndo, Me.tbHint, Me.Sep2, Me.tbScores, Me.tbTricks, Me.tbSep3})
        Me.ToolBar.ButtonSize = New System.Drawing.Size(44, 44)
        Me.ToolBar.DropDownArrows = True
        Me.ToolBar.ImageList = Me.tbImages
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(744, 53)
        Me.ToolBar.TabIndex = 2
        '
        'tbNewGame
        '
        Me.tbNewGame.Enabled = False
        Me.tbNewGame.ImageIndex = 6
        Me.tbNewGame.Name = "tbNewGame"
        Me.tbNewGame.Tag = "NewGame"
        Me.tbNewGame.Text = "New"
        Me.tbNewGame.ToolTipText = "Start New Game"
        '
        'Sep1
        '
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbLoad
        '
        Me.tbLoad.ImageIndex = 4
        Me.tbLoad.Name = "tbLoad"
        Me.tbLoad.Tag = "LoadHand"
        Me.tbLoad.Text = "Load"
        Me.tbLoad.ToolTipText = "Load saved game"
        '
        'tbSave
        '
        Me.tbSave.ImageIndex = 5
        Me.tbSave.Name = "tbSave"
        Me.tbSave.Tag = "SaveHand"
        Me.tbSave.Text = "Save"
        Me.tbSave.ToolTipText = "Save game"
        '
        'tbSep2
        '
        Me.tbSep2.Name = "tbSep2"
        Me.tbSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbUndo
        '
        Me.tbUndo.ImageIndex = 3
        Me.tbUndo.Name = "tbUndo"
        Me.tbUndo.Tag = "Undo"
        Me.tbUndo.Text = "Undo"
        Me.tbUndo.ToolTipText = "Take back last card"
        '
        'tbHint
        '
        Me.tbHint.ImageIndex = 0
        Me.tbHint.Name = "tbHint"
        Me.tbHint.Tag = "Hint"
        Me.tbHint.Text = "Hint"
        Me.tbHint.ToolTipText = "Hint"
        '
        'Sep2
        '
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbScores
        '
        Me.tbScores.ImageIndex = 1
        Me.tbScores.Name = "tbScores"
        Me.tbScores.Tag = "Scores"
        Me.tbScores.Text = "Scores"
        Me.tbScores.ToolTipText = "Show Scores on/off"
        '
        'tbTricks
        '
        Me.tbTricks.ImageIndex = 2
        Me.tbTricks.Name = "tbTricks"
        Me.tbTricks.Tag = "Tricks"
        Me.tbTricks.Text = "Played"
        Me.tbTricks.ToolTipText = "Show cards played"
        '
        'tbSep3
        '
        Me.tbSep3.Name = "tbSep3"
        Me.tbSep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbImages
        '
        Me.tbImages.ImageStream = CType(resources.GetObject("tbImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbImages.TransparentColor = System.Drawing.Color.Silver
        Me.tbImages.Images.SetKeyName(0, "")
        Me.tbImages.Images.SetKeyName(1, "")
        Me.tbImages.Images.SetKeyName(2, "")
        Me.tbImages.Images.SetKeyName(3, "")
        Me.tbImages.Images.SetKeyName(4, "")
        Me.tbImages.Images.SetKeyName(5, "")
        Me.tbImages.Images.SetKeyName(6, "")
        Me.tbImages.Images.SetKeyName(7, "")
        '
        'ShowBox
        '
        Me.ShowBox.Enabled = True
        Me.ShowBox.Location = New System.Drawing.Point(259, 163)
        Me.ShowBox.OcxState = CType(resources.GetObject("ShowBox.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ShowBox.Size = New System.Drawing.Size(468, 288)
        Me.ShowBox.TabIndex = 5
        Me.ShowBox.Visible = False
        '
        'panMain
        '
        Me.panMain.Controls.Add(Me.Table)
        Me.panMain.Controls.Add(Me.Splitter1)
        Me.panMain.Controls.Add(Me.panSide)
        Me.panMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panMain.Location = New System.Drawing.Point(0, 53)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(744, 462)
        Me.panMain.TabIndex = 6
        '
        'Table
        '
        Me.Table.BackColor = System.Drawing.Color.Green
        Me.Table.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Table.Controls.Add(Me.panScores)
        Me.Table.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Table.Location = New System.Drawing.Point(0, 0)
        Me.Table.Name = "Table"
        Me.Table.Size = New System.Drawing.Size(499, 462)
        Me.Table.TabIndex = 9
        '
        'panScores
        '
        Me.panScores.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.panScores.BackColor = System.Drawing.SystemColors.Control
        Me.panScores.BackgroundImage = CType(resources.GetObject("panScores.BackgroundImage"), System.Drawing.Image)
        Me.panScores.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.panScores.Location = New System.Drawing.Point(291, 326)
        Me.panScores.MaximumSize = New System.Drawing.Size(200, 128)
        Me.panScores.Name = "panScores"
        Me.panScores.Size = New System.Drawing.Size(200, 128)
        Me.panScores.TabIndex = 0
        Me.panScores.Visible = False
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(499, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 462)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        Me.Splitter1.Visible = False
        '
        'panSide
        '
        Me.panSide.Controls.Add(Me.BrowserAnal)
        Me.panSide.Dock = System.Windows.Forms.DockStyle.Right
        Me.panSide.Location = New System.Drawing.Point(504, 0)
        Me.panSide.Name = "panSide"
        Me.panSide.Size = New System.Drawing.Size(240, 462)
        Me.panSide.TabIndex = 0
        Me.panSide.Visible = False
        '
        'BrowserAnal
        '
        Me.BrowserAnal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BrowserAnal.Enabled = True
        Me.BrowserAnal.Location = New System.Drawing.Point(0, 0)
        Me.BrowserAnal.OcxState = CType(resources.GetObject("BrowserAnal.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BrowserAnal.Size = New System.Drawing.Size(240, 462)
        Me.BrowserAnal.TabIndex = 0
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(744, 542)
        Me.Controls.Add(Me.panMain)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ShowBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "MainForm"
        Me.Text = "GALDEVIO CardSharp "
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ShowBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panMain.ResumeLayout(False)
        Me.Table.ResumeLayout(False)
        Me.panSide.ResumeLayout(False)
        CType(Me.BrowserAnal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

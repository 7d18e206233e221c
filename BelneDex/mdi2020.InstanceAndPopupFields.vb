' Holds the public component fields of the main form and gives callers one shared form object. The
' Instance property builds a new mdi2020 on first use, and again whenever the previous one has
' been disposed, so asking after the form was closed yields a fresh window instead of a dead
' reference. HNDmake copies ten separately declared menu items into slots 1 through 10 of
' menuClassJM so that code can reach them by index. It must run after those items exist and before
' anything reads the indexed slots.
Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every field is declared WithEvents, so handler methods in the class can bind to these
    ''' components with Handles clauses, and assigning a new object to a field moves those handlers
    ''' to the new object.
    ''' </summary>
    Public WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents MRecent As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuKantanDE As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Two separate BackgroundWorker fields let two background jobs be started and tracked
    ''' independently of each other.
    ''' </summary>
    Public WithEvents BGsakusei As System.ComponentModel.BackgroundWorker
    Public WithEvents BGtuduki As System.ComponentModel.BackgroundWorker
    Public WithEvents pdPrinter As System.Drawing.Printing.PrintDocument
    Public WithEvents pop2komaDel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuKantanG As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuchekSJ As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents PopDGV As System.Windows.Forms.ContextMenuStrip
    Public WithEvents CopyToClipB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents PasteFromClipB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents POPJCelCOPY As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents POPJCelPASTE As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MenuIttebar As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MenuIttebarU As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents POPSJCelCOPY As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents POPSJCelPASTE As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents pop2Kakikae As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Pop1komaDel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Pop1komaAdd As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Pop2komaAdd As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuSaku2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents MenuLearn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuJSJs As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MenuJSJconvertJtoS As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuJSJaddSJ As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MenuJSJconvertStoJ As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents NIconMDI As System.Windows.Forms.NotifyIcon
    Public WithEvents menuPICS As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuTools As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolsObi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuObiO As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuObiSASIKAE As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolsTohgoh As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuketugoOP As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuketuM As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuketuJ As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuBUN As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuketuSASIKAE As System.Windows.Forms.ToolStripMenuItem

    ' インスタンスを作成
    Public Shared ReadOnly Property Instance() As mdi2020
        Get
            ' Visual styles are enabled on every read, before any form is created, so the first
            ' access that constructs the form gets styled controls.
            Application.EnableVisualStyles()

            ' IsDisposed is checked as well as Nothing because a closed form keeps its reference
            ' but can no longer be shown; OrElse skips the IsDisposed call when the field is
            ' Nothing.
            If (_instance Is Nothing) OrElse _instance.IsDisposed Then
                _instance = New mdi2020()
            End If

            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Slot 0 of menuClassJM is not filled here, so index-based code should use 1 to 10, matching
    ''' each field's numeric suffix; for example, _menuClassJM_3 goes to menuClassJM(3).
    ''' </summary>
    Private Sub HNDmake()
        Me.menuClassJM(1) = _menuClassJM_1
        Me.menuClassJM(2) = _menuClassJM_2
        Me.menuClassJM(3) = _menuClassJM_3
        Me.menuClassJM(4) = _menuClassJM_4
        Me.menuClassJM(5) = _menuClassJM_5
        Me.menuClassJM(6) = _menuClassJM_6
        Me.menuClassJM(7) = _menuClassJM_7
        Me.menuClassJM(8) = _menuClassJM_8
        Me.menuClassJM(9) = _menuClassJM_9
        Me.menuClassJM(10) = _menuClassJM_10
    End Sub


End Class

' Partial Form class holding the window's constructor, its disposal logic and its menu item
' fields. The constructor runs InitializeComponent before returning, so code that uses the form
' after construction sees whatever that setup assigned. Dispose later releases the components
' container on explicit disposal and then lets the base Form clean up. The menu fields are
' declared WithEvents, so handlers bound with Handles clauses follow whatever item is stored in
' each field. Each field stays Nothing until something assigns it.
Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DebuggerNonUserCode marks the constructor as non-user code, so with Just My Code enabled the
    ''' debugger steps over it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            ' The container is disposed only when it exists, so a form whose setup never created
            ' it does not throw a NullReferenceException here.
            If components IsNot Nothing Then components.Dispose()
        End If
        ' The base call sits outside the If, so the Form releases its own handle and resources on
        ' both the explicit and the finalizer path.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' Every field is Public, so other code can read or replace it. Assigning a new item to a
    ''' WithEvents field detaches Handles-bound handlers from the old item and attaches them to the
    ''' new one.
    ''' </summary>
    Public WithEvents menuShinki As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuOpen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuSave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuSaveAuto As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The order of these declarations does not set the menu layout. Items and separators appear in
    ''' the order they are added to a menu's DropDownItems collection.
    ''' </summary>
    Public WithEvents menuBar7 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuInsatuS As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuTEXTS As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuhtmlS As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuEnd As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuKantan As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuKantanE As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuKantanJK As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuKantanNM As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuKantanJ As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuKantanK As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuKantanT As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuKantanN As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuJName As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuJName2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuJNames As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuBar6 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuClass As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuRoom As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuLesson As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuTeach As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuBar3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuLock2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuUnlock2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuZen12 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuZen22 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuSyousaiSettei As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuBar4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuJyugyo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuSjyugyoA As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuSjyugyo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuBar8 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuCJyugyoA As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuBar9 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuCJyugyo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuRJyugyo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuLJyugyo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuTJyugyo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuCRLTJyugyo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuBar5 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menuJugyoDelNokori As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuJugyoDel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuJugyoDel2 As System.Windows.Forms.ToolStripMenuItem

End Class

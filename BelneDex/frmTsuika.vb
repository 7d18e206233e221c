' Designer-side partial declaration of a Windows form that holds its grid columns, check boxes and
' control arrays as fields, along with a few flags and selection indexes. The DesignerGenerated
' attribute marks the class as designer-managed, and the form's other partial code reads and
' writes these fields. No member here has its own logic, so all behaviour comes from whichever
' code assigns and handles them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTsuika
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents, methods can bind to their events with Handles clauses.
    ''' Assigning a new object to one of these fields detaches handlers from the old object and
    ''' attaches them to the new one.
    ''' </summary>
    Friend WithEvents ChkClsRoomRep As CheckBox
    Friend WithEvents ChkLoadDefaultRoom As CheckBox
    ''' <summary>
    ''' The grid column fields mix text, combo box and check box column types. A combo box column
    ''' cell raises a DataError when its value is missing from that column's item list.
    ''' </summary>
    Friend WithEvents TFull As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TKyouka As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TGaku As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents TTan As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Tkoumu As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A check box column cell's Value is typed Object, so code reading it should convert it rather
    ''' than assume a Boolean.
    ''' </summary>
    Friend WithEvents TJou As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TRenzoku As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TKyukei As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TMemo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TCountPD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRens As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRENBRK As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TNCount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1JKin As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnGOZEN As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TNW As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnCLREN As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnOptGakunen As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents cComm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CFull As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cRyaku1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cRyaku2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cGaku As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents rComm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents rFull As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents rRyaku1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents rRyaku2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents rGaku As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents RintLen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents invisible As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tantoh As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LComm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LFull As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LRyaku1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LRyaku2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LGaku As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents LRoom As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents opt1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents opt2 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2DayWKEND As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnCareAFTN As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2NoAFTN As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents opt4 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn

    ''' <summary>
    ''' These arrays are declared without a size, so they stay Nothing until code assigns them.
    ''' Indexing one before that throws a NullReferenceException.
    ''' </summary>
    Public CheckKamoku() As CheckBox
    ''' <summary>
    ''' The element type is used as declared. Each element is Nothing until it is created and
    ''' stored.
    ''' </summary>
    Public TextCSVFile() As REMOVEcrlfTextBox    'CSVファイル名入力
    Public TextJikanFile() As REMOVEcrlfTextBox    '時間割ファイル名入力

    ''' <summary>
    ''' These auto-implemented properties start as False on every new instance.
    ''' </summary>
    Public Property Sinki As Boolean
    Public Property BComp As Boolean
    ''' <summary>
    ''' These private flags also default to False until some code sets them.
    ''' </summary>
    Private bolRomRep As Boolean
    Private bolRomDefLoad As Boolean
    ''' <summary>
    ''' These Integer fields start at 0. Because 0 is also a valid first index, reading one before
    ''' it is set cannot tell "nothing chosen" apart from the first item.
    ''' </summary>
    Private pintClassSEL As Integer
    Private pintRoomSEL As Integer
    Private pintLessonSEL As Integer
    Private pintTeachSEL As Integer

    ''' <summary>
    ''' This Shared field is one slot common to all instances, holding at most one frmTsuika
    ''' reference. It is Nothing until assigned.
    ''' </summary>
    Private Shared _instance As frmTsuika
End Class

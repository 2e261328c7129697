' Holds the form's controls as fields of a partial class. Each WithEvents field lets Handles
' clauses attach event handlers to its control, while three arrays group buttons and text boxes
' without that binding.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents keeps Handles-based handlers attached when a field is reassigned, but a field
    ''' still Nothing raises no events, and using its members throws.
    ''' </summary>
    Friend WithEvents Command24 As System.Windows.Forms.Button
    Friend WithEvents Command25 As System.Windows.Forms.Button
    Friend WithEvents Check11 As System.Windows.Forms.CheckBox
    Friend WithEvents Combo7 As System.Windows.Forms.ComboBox
    Friend WithEvents Frame10 As System.Windows.Forms.GroupBox
    Friend WithEvents Command29 As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Frame9 As System.Windows.Forms.GroupBox
    Friend WithEvents Check14 As System.Windows.Forms.CheckBox
    Friend WithEvents Check13 As System.Windows.Forms.CheckBox
    Friend WithEvents Command30 As System.Windows.Forms.Button
    Friend WithEvents Frame26 As System.Windows.Forms.GroupBox
    Friend WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SSTab1 As System.Windows.Forms.TabControl
    Friend WithEvents Combo2 As System.Windows.Forms.ComboBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Text3 As System.Windows.Forms.TextBox
    Friend WithEvents _Label3_0 As System.Windows.Forms.Label
    Friend WithEvents _Label3_10 As System.Windows.Forms.Label
    Friend WithEvents _Label3_8 As System.Windows.Forms.Label
    Friend WithEvents _Label3_7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents _Label3_6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel_Size2 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Size1 As System.Windows.Forms.Panel
    Friend WithEvents Cmd_Data As System.Windows.Forms.Button
    ''' <summary>
    ''' One ToolTip component can carry text for many controls, each set through SetToolTip.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Read FileName only after ShowDialog returns DialogResult.OK.
    ''' </summary>
    Friend WithEvents CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CommonDialog1Save As System.Windows.Forms.SaveFileDialog

    ''' <summary>
    ''' Dim at class level makes this Private, and since it lacks WithEvents its buttons need
    ''' AddHandler for events; indexing it before assignment throws NullReferenceException.
    ''' </summary>
    Dim Command26() As System.Windows.Forms.Button
    ''' <summary>
    ''' Public, unlike the other two arrays, so code outside this class can read or replace it.
    ''' </summary>
    Public Text14() As System.Windows.Forms.TextBox
    Dim Text23() As System.Windows.Forms.TextBox
End Class

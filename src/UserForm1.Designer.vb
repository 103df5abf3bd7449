<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserForm1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents zInsPoint4 As RadioButton
    Friend WithEvents PDim3 As TextBox
    Friend WithEvents PDim5 As TextBox
    Friend WithEvents zInsPoint5 As RadioButton
    Friend WithEvents MultipleItems As CheckBox
    Friend WithEvents PDim1 As TextBox
    Friend WithEvents zInsPoint3 As RadioButton
    Friend WithEvents PictureBox6 As PictureBox
    Friend WithEvents Mirror As CheckBox
    Friend WithEvents MultiPage1 As TabControl
    Friend WithEvents Page1 As TabPage
    Friend WithEvents InsPoint3 As RadioButton
    Friend WithEvents InsPoint2 As RadioButton
    Friend WithEvents InsPoint4 As RadioButton
    Friend WithEvents InsPoint1 As RadioButton
    Friend WithEvents InsPoint0 As RadioButton
    Friend WithEvents ODim2 As TextBox
    Friend WithEvents ODim1 As TextBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Page2 As TabPage
    Friend WithEvents GInsPoint5 As RadioButton
    Friend WithEvents GInsPoint4 As RadioButton
    Friend WithEvents GInsPoint3 As RadioButton
    Friend WithEvents GInsPoint2 As RadioButton
    Friend WithEvents GInsPoint1 As RadioButton
    Friend WithEvents GInsPoint0 As RadioButton
    Friend WithEvents GDim3 As TextBox
    Friend WithEvents GDim4 As TextBox
    Friend WithEvents GDim2 As TextBox
    Friend WithEvents GDim1 As TextBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Page3 As TabPage
    Friend WithEvents CircleCenter As RadioButton
    Friend WithEvents CDim1 As TextBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Page4 As TabPage
    Friend WithEvents TInsPoint7 As RadioButton
    Friend WithEvents TInsPoint6 As RadioButton
    Friend WithEvents TInsPoint5 As RadioButton
    Friend WithEvents TInsPoint4 As RadioButton
    Friend WithEvents TInsPoint3 As RadioButton
    Friend WithEvents TInsPoint2 As RadioButton
    Friend WithEvents TInsPoint1 As RadioButton
    Friend WithEvents TInsPoint0 As RadioButton
    Friend WithEvents TDim4 As TextBox
    Friend WithEvents TDim5 As TextBox
    Friend WithEvents TDim2 As TextBox
    Friend WithEvents TDim1 As TextBox
    Friend WithEvents TDim6 As TextBox
    Friend WithEvents TDim3 As TextBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents Page5 As TabPage
    Friend WithEvents zInsPoint2 As RadioButton
    Friend WithEvents zInsPoint6 As RadioButton
    Friend WithEvents zInsPoint1 As RadioButton
    Friend WithEvents zInsPoint0 As RadioButton
    Friend WithEvents ZDim6 As TextBox
    Friend WithEvents ZDim5 As TextBox
    Friend WithEvents ZDim4 As TextBox
    Friend WithEvents ZDim2 As TextBox
    Friend WithEvents ZDim3 As TextBox
    Friend WithEvents ZDim1 As TextBox
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents Page6 As TabPage
    Friend WithEvents pInsPoint7 As RadioButton
    Friend WithEvents pInsPoint6 As RadioButton
    Friend WithEvents pInsPoint5 As RadioButton
    Friend WithEvents pInsPoint4 As RadioButton
    Friend WithEvents pInsPoint3 As RadioButton
    Friend WithEvents pInsPoint2 As RadioButton
    Friend WithEvents pInsPoint1 As RadioButton
    Friend WithEvents pInsPoint0 As RadioButton
    Friend WithEvents PDim4 As TextBox
    Friend WithEvents PDim2 As TextBox
    Friend WithEvents PDim6 As TextBox
    Friend WithEvents Frame1 As GroupBox
    Friend WithEvents Angle As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents RotationCheck As CheckBox
    Friend WithEvents Help As Button
    Friend WithEvents Cancel As Button
    Friend WithEvents OK As Button
    Friend WithEvents Config As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Label1 As Label
End Class

' Declares the form's controls as WithEvents fields, covering interpolation, mirroring,
' serial-port, capture and temperature-scale settings, along with a few small private types.
' HandleCaptureTick takes an untyped callback argument, converts it to Boolean and passes it on to
' UpdateFrame.
Imports OpenCvSharp
Imports OpenCvSharp.Extensions
Imports OpenCvSharp.UserInterface

Partial Public Class ImageViewerForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one moves any Handles-bound
    ''' event handlers onto the new instance.
    ''' </summary>
    Friend WithEvents GroupBox_Interpolation As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_Cubic As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Nearest As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox_Mirror As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_flip_none As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_flip_y As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox_COM As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_COM_CLOSE As System.Windows.Forms.Button
    Friend WithEvents _LB_COM_STATUS As System.Windows.Forms.Label
    Friend WithEvents Bt_Find_COM As System.Windows.Forms.Button
    Friend WithEvents Bt_COM_OPEN As System.Windows.Forms.Button
    Friend WithEvents ComboBox_COMLIST As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox_ThermalImage As System.Windows.Forms.GroupBox
    Friend WithEvents BT_Capture As System.Windows.Forms.Button
    Friend WithEvents CheckBox_Show_Info_Tools As System.Windows.Forms.CheckBox
    Friend WithEvents Label_xy As System.Windows.Forms.Label
    Friend WithEvents CheckBox_block As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' PictureBoxIpl is the OpenCvSharp.UserInterface picture box for showing OpenCV images.
    ''' </summary>
    Friend WithEvents PictureBoxIpl_heatbar As OpenCvSharp.UserInterface.PictureBoxIpl
    Friend WithEvents PictureBoxIpl_Origin As OpenCvSharp.UserInterface.PictureBoxIpl
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so code reading these fixed scale bounds must convert it
    ''' before doing numeric image work.
    ''' </summary>
    Friend WithEvents NumericUpDown_Scale_Max_Fixed As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_Scale_Min_Fixed As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox_AutoScale_Enable As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_SaveTemp As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' The Object parameter fits callbacks that pass one untyped state value. CBool turns Nothing
    ''' into False and throws InvalidCastException on values it cannot convert.
    ''' </summary>
    Private Sub HandleCaptureTick(ByVal a As Object)
        UpdateFrame(CBool(a))
    End Sub

    ''' <summary>
    ''' A Structure is copied on assignment, so changing a copied LevelSample leaves the original's
    ''' two Vec2b bytes unchanged.
    ''' </summary>
    Private Structure LevelSample
        Public Value As OpenCvSharp.Vec2b
    End Structure

    ''' <summary>
    ''' Its single Boolean parameter matches the one argument HandleCaptureTick passes to
    ''' UpdateFrame.
    ''' </summary>
    Private Delegate Sub UpdateFrameHandler(ByVal State As Boolean)

    ''' <summary>
    ''' Like LevelSample, but the wrapped Vec3b holds three bytes.
    ''' </summary>
    Private Structure Pixel3bHolder
        Public Value As OpenCvSharp.Vec3b
    End Structure
End Class

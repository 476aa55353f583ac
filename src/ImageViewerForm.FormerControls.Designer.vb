Partial Class ImageViewerForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Timer_Request As System.Windows.Forms.Timer
    Friend WithEvents CheckBox_SaveAlarm As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_AlarmSoundOff As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Low_Area1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_High_Area1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label_Hysteresis As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_Hysteresis As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_Alarm_Lowerlimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_Alam_Upperlimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton_Area As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Alldata As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_3point As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox_REC As System.Windows.Forms.CheckBox
    Friend WithEvents LB_INTERVAL As System.Windows.Forms.Label
    Friend WithEvents BT_INC As System.Windows.Forms.Button
    Friend WithEvents BT_DEC As System.Windows.Forms.Button
    Friend WithEvents BT_COM_STOP As System.Windows.Forms.Button
    Friend WithEvents _Label_COM_STOP As System.Windows.Forms.Label
    Friend WithEvents BT_REQUEST_REPEAT As System.Windows.Forms.Button
    Friend WithEvents _Label_REQUEST_REPEAT As System.Windows.Forms.Label
    Friend WithEvents _Label_PIXEL_MAX As System.Windows.Forms.Label
    Friend WithEvents _Label_PIXEL_MIN As System.Windows.Forms.Label
    Friend WithEvents LB_PIXEL_MAX As System.Windows.Forms.Label
    Friend WithEvents LB_PIXEL_MIN As System.Windows.Forms.Label
    Friend WithEvents _Label_COM_PERIOD As System.Windows.Forms.Label
    Friend WithEvents GroupBox_ColorMap As System.Windows.Forms.GroupBox
    Friend WithEvents Button_Scheme_DEC As System.Windows.Forms.Button
    Friend WithEvents Button_Scheme_INC As System.Windows.Forms.Button
    Friend WithEvents Label_ColorSchemes As System.Windows.Forms.Label
    Friend WithEvents GroupBox_LowPassFilter As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox_Gaussian As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_FIR As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_IIR As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox_Pixel As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_16by16 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_8by8 As System.Windows.Forms.RadioButton

End Class

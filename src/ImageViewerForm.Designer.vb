<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class ImageViewerForm
    Inherits System.Windows.Forms.Form

    Private _captureTimer As System.Threading.Timer
    Private _comPortName As String
    Private Shared _headerCode As Byte
    Private Shared _footerCode As Byte
    Private _frameIndex As Integer
    Private _pointsX As Short()
    Private _pointsY As Short()
    Private _lastCaptureTime As DateTime
    Private _frameLength As UShort
    Private _frameBuffer As Byte()
    Private _frameWidth As Single
    Private _frameHeight As Single
    Private _alarmCounter As Integer
    Private _logWriter As IO.StreamWriter
    Private _centerPoint As OpenCvSharp.Point
    Private _cursorPoint As OpenCvSharp.Point
    Private _colorSchemeIndex As Integer
    Private _hotSpotPoint As OpenCvSharp.Point
    Private _lowColor As OpenCvSharp.Scalar
    Private _highColor As OpenCvSharp.Scalar
    Private _videoWriter As OpenCvSharp.VideoWriter
    Private _videoSize As OpenCvSharp.Size
    Private _blockRecords As AreaSample()
    Private _gainValue As Short
    Private _highThreshold As Short
    Private _comStatusCode As Byte
    Private _alarmMode As Byte
    Private _commandText As String
    Private _responseText As String
    Private _archiveFolder As String
    Private _deviceName As String
    Private _outputPath As String
    Private _csvRow As String
    Private _auditWriter As IO.StreamWriter
    Private _areaMinTemp As Single
    Private _areaMaxTemp As Single
    Private _hysteresisValue As Single
    Private _alarmLowerLimit As Single
    Private Shared _defaultSensorId As Byte
    Private _sampleCount As Integer
    Private _scale As Integer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents timerRequest As System.Windows.Forms.Timer
    Friend WithEvents serialPort1 As IO.Ports.SerialPort
    Friend WithEvents label2 As Label
    Friend WithEvents groupBox1 As GroupBox
    Friend WithEvents checkBoxSaveAlarm As CheckBox
    Friend WithEvents checkBoxAlarmSoundOff As CheckBox
    Friend WithEvents checkBoxLowArea1 As CheckBox
    Friend WithEvents checkBoxHighArea1 As CheckBox
    Friend WithEvents labelHysteresis As Label
    Friend WithEvents numericUpDownHysteresis As NumericUpDown
    Friend WithEvents numericUpDownAlarmLowerlimit As NumericUpDown
    Friend WithEvents numericUpDownAlamUpperlimit As NumericUpDown
    Friend WithEvents radioButtonArea As RadioButton
    Friend WithEvents radioButtonAlldata As RadioButton
    Friend WithEvents radioButton3point As RadioButton
    Friend WithEvents groupBox7 As GroupBox
    Friend WithEvents checkBoxRec As CheckBox
    Friend WithEvents label1 As Label
    Friend WithEvents lbInterval As Label
    Friend WithEvents btInc As Button
    Friend WithEvents btDec As Button
    Friend WithEvents pictureBox1 As PictureBox
    Friend WithEvents btComStop As Button
    Friend WithEvents pictureBox3 As PictureBox
    Friend WithEvents labelComStop As Label
    Friend WithEvents btRequestRepeat As Button
    Friend WithEvents labelRequestRepeat As Label
    Friend WithEvents pictureBox2 As PictureBox
    Friend WithEvents labelPixelMax As Label
    Friend WithEvents pictureBox4 As PictureBox
    Friend WithEvents labelPixelMin As Label
    Friend WithEvents lbPixelMax As Label
    Friend WithEvents pictureBox22 As PictureBox
    Friend WithEvents lbPixelMin As Label
    Friend WithEvents labelComPeriod As Label
    Friend WithEvents logoBox As PictureBox
    Friend WithEvents groupBoxColorMap As GroupBox
    Friend WithEvents buttonSchemeDec As Button
    Friend WithEvents buttonSchemeInc As Button
    Friend WithEvents labelColorSchemes As Label
    Friend WithEvents groupBoxLowPassFilter As GroupBox
    Friend WithEvents checkBoxGaussian As CheckBox
    Friend WithEvents checkBoxFir As CheckBox
    Friend WithEvents checkBoxIir As CheckBox
    Friend WithEvents groupBoxPixel As GroupBox
    Friend WithEvents radioButton16by16 As RadioButton
    Friend WithEvents radioButton8by8 As RadioButton
    Friend WithEvents _groupBoxInterpolation As GroupBox
    Friend WithEvents _cubicRadioButton As RadioButton
    Friend WithEvents _nearestRadioButton As RadioButton
    Friend WithEvents _groupBoxMirror As GroupBox
    Friend WithEvents _flipNoneRadioButton As RadioButton
    Friend WithEvents _flipYRadioButton As RadioButton
    Friend WithEvents _comGroupBox As GroupBox
    Friend WithEvents _buttonComClose As Button
    Friend WithEvents _comStatusLabel As Label
    Friend WithEvents _buttonFindCom As Button
    Friend WithEvents _buttonComOpen As Button
    Friend WithEvents _comPortComboBox As ComboBox
    Friend WithEvents _groupBoxThermalImage As GroupBox
    Friend WithEvents _buttonCapture As Button
    Friend WithEvents _checkBoxShowInfoTools As CheckBox
    Friend WithEvents _labelXy As Label
    Friend WithEvents _blockCheckBox As CheckBox
    Friend WithEvents _heatBarPictureBox As OpenCvSharp.UserInterface.PictureBoxIpl
    Friend WithEvents _originPictureBox As OpenCvSharp.UserInterface.PictureBoxIpl
    Friend WithEvents _datePicker As DateTimePicker
    Friend WithEvents _numericUpDownScaleMaxFixed As NumericUpDown
    Friend WithEvents _numericUpDownScaleMinFixed As NumericUpDown
    Friend WithEvents _autoScaleCheckBox As CheckBox
    Friend WithEvents _checkBoxSaveTemp As CheckBox
End Class

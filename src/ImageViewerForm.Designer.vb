<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class ImageViewerForm
    Inherits System.Windows.Forms.Form

    Private _captureTimer As System.Threading.Timer
    Private _comPortName As String
    Private Shared _headerCode As Byte
    Private Shared _footerCode As Byte
    Private _lastPixel As Integer
    Private _readings As Short()
    Private _sortedReadings As Short()
    Private _lastCaptureTime As DateTime
    Private _frameLength As UShort
    Private _frameBuffer As Byte()
    Private _frameMax As Single
    Private _frameMin As Single
    Private _expectedFrameLength As Integer
    Private _logWriter As IO.StreamWriter
    Private _lineStart As OpenCvSharp.Point
    Private _lineEnd As OpenCvSharp.Point
    Private _colorSchemeIndex As Integer
    Private _textOrigin As OpenCvSharp.Point
    Private _lowColor As OpenCvSharp.Scalar
    Private _highColor As OpenCvSharp.Scalar
    Private _videoWriter As OpenCvSharp.VideoWriter
    Private _videoSize As OpenCvSharp.Size
    Private _blockRecords As LevelSample()
    Private _lowAlarmLevel As Short
    Private _highAlarmLevel As Short
    Private _comStatusCode As Byte
    Private _alarmRaised As Byte
    Private _captureFolder As String
    Private _videoFolder As String
    Private _alarmFolder As String
    Private _logFolder As String
    Private _logPath As String
    Private _csvRow As String
    Private _auditWriter As IO.StreamWriter
    Private _areaMinTemp As Single
    Private _areaMaxTemp As Single
    Private _displayMin As Single
    Private _displayMax As Single
    Private Shared _defaultSensorId As Byte
    Private _areaRowStart As Integer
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
    Friend WithEvents numericUpDownComPeriod As NumericUpDown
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
    Friend WithEvents radioButtonNormal As RadioButton
    Friend WithEvents radioButtonMirror As RadioButton
    Friend WithEvents _comGroupBox As GroupBox
    Friend WithEvents _buttonComClose As Button
    Friend WithEvents _comStatusLabel As Label
    Friend WithEvents _buttonFindCom As Button
    Friend WithEvents _buttonComOpen As Button
    Friend WithEvents _comPortComboBox As ComboBox
    Friend WithEvents _groupBoxThermalImage As GroupBox
    Friend WithEvents _buttonCapture As Button
    Friend WithEvents checkBoxShowValue As CheckBox
    Friend WithEvents _labelXy As Label
    Friend WithEvents checkBoxGrid As CheckBox
    Friend WithEvents _heatBarPictureBox As OpenCvSharp.UserInterface.PictureBoxIpl
    Friend WithEvents _originPictureBox As OpenCvSharp.UserInterface.PictureBoxIpl
    Friend WithEvents _datePicker As DateTimePicker
    Friend WithEvents _numericUpDownScaleMaxFixed As NumericUpDown
    Friend WithEvents _numericUpDownScaleMinFixed As NumericUpDown
    Friend WithEvents _autoScaleCheckBox As CheckBox
    Friend WithEvents _checkBoxSaveTemp As CheckBox

    Private Sub InitializeRuntimeState()
        _components = New System.ComponentModel.Container()
        serialPort1 = New IO.Ports.SerialPort(_components)

        _comPortComboBox = New ComboBox With {.Location = New Point(8, 20), .Size = New Size(184, 21), .DropDownStyle = ComboBoxStyle.DropDownList}
        _buttonFindCom = New Button With {.Text = "Find", .Location = New Point(8, 48), .Size = New Size(58, 24)}
        _buttonComOpen = New Button With {.Text = "Open", .Location = New Point(71, 48), .Size = New Size(58, 24)}
        _buttonComClose = New Button With {.Text = "Close", .Location = New Point(134, 48), .Size = New Size(58, 24)}
        _comStatusLabel = New Label With {.Location = New Point(8, 78), .Size = New Size(184, 20), .BackColor = Color.FromArgb(255, 0, 0), .TextAlign = ContentAlignment.MiddleCenter}
        _comGroupBox = New GroupBox With {.Text = "COM", .Location = New Point(8, 8), .Size = New Size(200, 106)}
        _comGroupBox.Controls.AddRange(New Control() {_comPortComboBox, _buttonFindCom, _buttonComOpen, _buttonComClose, _comStatusLabel})

        btRequestRepeat = New Button With {.Text = "Start", .Location = New Point(8, 20), .Size = New Size(88, 24)}
        btComStop = New Button With {.Text = "Stop", .Location = New Point(104, 20), .Size = New Size(88, 24)}
        label1 = New Label With {.Text = "Interval ms", .Location = New Point(8, 54), .Size = New Size(78, 20)}
        btDec = New Button With {.Text = "-", .Location = New Point(88, 50), .Size = New Size(24, 22)}
        lbInterval = New Label With {.Location = New Point(114, 54), .Size = New Size(46, 16), .TextAlign = ContentAlignment.TopCenter}
        btInc = New Button With {.Text = "+", .Location = New Point(162, 50), .Size = New Size(24, 22)}
        labelComPeriod = New Label With {.Text = "Period", .Location = New Point(8, 82), .Size = New Size(78, 20)}
        numericUpDownComPeriod = New NumericUpDown With {.Location = New Point(88, 80), .Size = New Size(98, 20), .Maximum = 10000}
        checkBoxRec = New CheckBox With {.Text = "Rec", .Location = New Point(8, 106), .Size = New Size(80, 20), .Enabled = False}
        labelPixelMax = New Label With {.Text = "Max", .Location = New Point(8, 132), .Size = New Size(40, 20)}
        lbPixelMax = New Label With {.Location = New Point(50, 132), .Size = New Size(60, 16)}
        labelPixelMin = New Label With {.Text = "Min", .Location = New Point(8, 152), .Size = New Size(40, 20)}
        lbPixelMin = New Label With {.Location = New Point(50, 152), .Size = New Size(60, 16)}
        groupBox7 = New GroupBox With {.Text = "Sensor", .Location = New Point(8, 120), .Size = New Size(200, 176)}
        groupBox7.Controls.AddRange(New Control() {btRequestRepeat, btComStop, label1, btDec, lbInterval, btInc, labelComPeriod, numericUpDownComPeriod, checkBoxRec, labelPixelMax, lbPixelMax, labelPixelMin, lbPixelMin})

        radioButton8by8 = New RadioButton With {.Text = "8x8", .Location = New Point(8, 18), .Size = New Size(88, 20)}
        radioButton16by16 = New RadioButton With {.Text = "16x16", .Location = New Point(100, 18), .Size = New Size(88, 20)}
        groupBoxPixel = New GroupBox With {.Text = "Pixel", .Location = New Point(8, 302), .Size = New Size(200, 44)}
        groupBoxPixel.Controls.AddRange(New Control() {radioButton8by8, radioButton16by16})

        buttonSchemeDec = New Button With {.Text = "<", .Location = New Point(8, 18), .Size = New Size(28, 22)}
        labelColorSchemes = New Label With {.Location = New Point(40, 22), .Size = New Size(120, 16), .TextAlign = ContentAlignment.TopCenter}
        buttonSchemeInc = New Button With {.Text = ">", .Location = New Point(164, 18), .Size = New Size(28, 22)}
        groupBoxColorMap = New GroupBox With {.Text = "Color map", .Location = New Point(8, 352), .Size = New Size(200, 48)}
        groupBoxColorMap.Controls.AddRange(New Control() {buttonSchemeDec, labelColorSchemes, buttonSchemeInc})

        checkBoxGaussian = New CheckBox With {.Text = "Gauss", .Location = New Point(8, 18), .Size = New Size(66, 20)}
        checkBoxFir = New CheckBox With {.Text = "FIR", .Location = New Point(76, 18), .Size = New Size(58, 20)}
        checkBoxIir = New CheckBox With {.Text = "IIR", .Location = New Point(136, 18), .Size = New Size(58, 20)}
        groupBoxLowPassFilter = New GroupBox With {.Text = "Filter", .Location = New Point(8, 406), .Size = New Size(200, 44)}
        groupBoxLowPassFilter.Controls.AddRange(New Control() {checkBoxGaussian, checkBoxFir, checkBoxIir})

        radioButtonNormal = New RadioButton With {.Text = "Normal", .Location = New Point(8, 18), .Size = New Size(88, 20), .Checked = True}
        radioButtonMirror = New RadioButton With {.Text = "Mirror", .Location = New Point(100, 18), .Size = New Size(88, 20)}
        _groupBoxMirror = New GroupBox With {.Text = "Mirror", .Location = New Point(8, 456), .Size = New Size(200, 44)}
        _groupBoxMirror.Controls.AddRange(New Control() {radioButtonNormal, radioButtonMirror})

        _nearestRadioButton = New RadioButton With {.Text = "Nearest", .Location = New Point(8, 18), .Size = New Size(88, 20), .Checked = True}
        _cubicRadioButton = New RadioButton With {.Text = "Cubic", .Location = New Point(100, 18), .Size = New Size(88, 20)}
        _groupBoxInterpolation = New GroupBox With {.Text = "Resize", .Location = New Point(8, 506), .Size = New Size(200, 44)}
        _groupBoxInterpolation.Controls.AddRange(New Control() {_nearestRadioButton, _cubicRadioButton})

        _originPictureBox = New OpenCvSharp.UserInterface.PictureBoxIpl With {.Location = New Point(8, 20), .Size = New Size(320, 320), .BackColor = Color.Black}
        _heatBarPictureBox = New OpenCvSharp.UserInterface.PictureBoxIpl With {.Location = New Point(336, 20), .Size = New Size(20, 320)}
        radioButtonAlldata = New RadioButton With {.Text = "All", .Location = New Point(8, 348), .Size = New Size(60, 20), .Checked = True}
        radioButtonArea = New RadioButton With {.Text = "Area", .Location = New Point(70, 348), .Size = New Size(66, 20)}
        checkBoxShowValue = New CheckBox With {.Text = "Values", .Location = New Point(140, 348), .Size = New Size(76, 20)}
        checkBoxGrid = New CheckBox With {.Text = "Grid", .Location = New Point(220, 348), .Size = New Size(58, 20)}
        _buttonCapture = New Button With {.Text = "Capture", .Location = New Point(282, 345), .Size = New Size(74, 24)}
        _labelXy = New Label With {.Location = New Point(8, 374), .Size = New Size(348, 16)}
        _autoScaleCheckBox = New CheckBox With {.Text = "Auto scale", .Location = New Point(8, 396), .Size = New Size(98, 20), .Checked = True}
        _numericUpDownScaleMinFixed = New NumericUpDown With {.Location = New Point(110, 394), .Size = New Size(56, 20), .Minimum = -40, .Maximum = 300, .Value = 20}
        _numericUpDownScaleMaxFixed = New NumericUpDown With {.Location = New Point(172, 394), .Size = New Size(56, 20), .Minimum = -39, .Maximum = 300, .Value = 40}
        _checkBoxSaveTemp = New CheckBox With {.Text = "Save temp", .Location = New Point(250, 396), .Size = New Size(100, 20)}
        _groupBoxThermalImage = New GroupBox With {.Text = "Thermal image", .Location = New Point(216, 8), .Size = New Size(366, 424)}
        _groupBoxThermalImage.Controls.AddRange(New Control() {_originPictureBox, _heatBarPictureBox, radioButtonAlldata, radioButtonArea, checkBoxShowValue, checkBoxGrid, _buttonCapture, _labelXy, _autoScaleCheckBox, _numericUpDownScaleMinFixed, _numericUpDownScaleMaxFixed, _checkBoxSaveTemp})

        label2 = New Label With {.Text = "Low / High", .Location = New Point(8, 22), .Size = New Size(80, 20)}
        numericUpDownAlarmLowerlimit = New NumericUpDown With {.Location = New Point(90, 20), .Size = New Size(56, 20), .Minimum = -40, .Maximum = 300, .Value = 10}
        numericUpDownAlamUpperlimit = New NumericUpDown With {.Location = New Point(152, 20), .Size = New Size(56, 20), .Minimum = -40, .Maximum = 300, .Value = 40}
        labelHysteresis = New Label With {.Text = "Hysteresis", .Location = New Point(220, 22), .Size = New Size(74, 20)}
        numericUpDownHysteresis = New NumericUpDown With {.Location = New Point(296, 20), .Size = New Size(56, 20), .Maximum = 20, .Value = 1}
        checkBoxLowArea1 = New CheckBox With {.Text = "Low", .Location = New Point(8, 48), .Size = New Size(60, 20)}
        checkBoxHighArea1 = New CheckBox With {.Text = "High", .Location = New Point(70, 48), .Size = New Size(64, 20)}
        checkBoxAlarmSoundOff = New CheckBox With {.Text = "Sound off", .Location = New Point(136, 48), .Size = New Size(100, 20)}
        checkBoxSaveAlarm = New CheckBox With {.Text = "Save alarm", .Location = New Point(240, 48), .Size = New Size(100, 20)}
        groupBox1 = New GroupBox With {.Text = "Alarm", .Location = New Point(216, 438), .Size = New Size(366, 76)}
        groupBox1.Controls.AddRange(New Control() {label2, numericUpDownAlarmLowerlimit, numericUpDownAlamUpperlimit, labelHysteresis, numericUpDownHysteresis, checkBoxLowArea1, checkBoxHighArea1, checkBoxAlarmSoundOff, checkBoxSaveAlarm})

        ClientSize = New Size(590, 558)
        Text = "Thermal viewer"
        Controls.AddRange(New Control() {_comGroupBox, groupBox7, groupBoxPixel, groupBoxColorMap, groupBoxLowPassFilter, _groupBoxMirror, _groupBoxInterpolation, _groupBoxThermalImage, groupBox1})

        AddHandler numericUpDownAlarmLowerlimit.ValueChanged, AddressOf OnLeftValueChanged
        AddHandler numericUpDownAlamUpperlimit.ValueChanged, AddressOf OnTopValueChanged
        AddHandler numericUpDownHysteresis.ValueChanged, AddressOf OnOffsetsChanged
        AddHandler checkBoxAlarmSoundOff.CheckedChanged, AddressOf OnFormLoad2
        AddHandler buttonSchemeDec.Click, AddressOf OnFilterUpClick
        AddHandler buttonSchemeInc.Click, AddressOf OnFilterDownClick
        AddHandler radioButton8by8.CheckedChanged, AddressOf InitializeGrid
        AddHandler radioButton16by16.CheckedChanged, AddressOf InitializeGrid
        AddHandler _originPictureBox.MouseDown, AddressOf OnMouseDownSelect
        AddHandler _originPictureBox.MouseMove, AddressOf HandleMouseMove
        AddHandler _originPictureBox.MouseUp, AddressOf HandleMouseMove2
        AddHandler btRequestRepeat.Click, AddressOf HandleStartClick
        AddHandler btComStop.Click, AddressOf HandleRefreshTick
        AddHandler _buttonComClose.Click, AddressOf HandleComCloseClick
        AddHandler btInc.Click, AddressOf HandleIntervalIncClick
        AddHandler btDec.Click, AddressOf HandleIntervalDecClick
        AddHandler radioButtonMirror.CheckedChanged, AddressOf UpdateInfoLabel
        AddHandler checkBoxFir.CheckedChanged, AddressOf SyncPendingFlag
        AddHandler checkBoxIir.CheckedChanged, AddressOf HandleIirCheckedChanged
        AddHandler _numericUpDownScaleMinFixed.ValueChanged, AddressOf HandleFixedScaleChanged
        AddHandler _numericUpDownScaleMaxFixed.ValueChanged, AddressOf HandleFixedScaleChanged
        AddHandler _checkBoxSaveTemp.CheckedChanged, AddressOf HandleSaveTempChanged
        AddHandler checkBoxRec.CheckedChanged, AddressOf HandleRecCheckedChanged
        AddHandler _buttonFindCom.Click, AddressOf HandleFindComClick
        AddHandler _buttonComOpen.Click, AddressOf HandleComOpenClick
        AddHandler _buttonCapture.Click, AddressOf HandleCaptureClick
        AddHandler FormClosing, AddressOf OnFormClosing
        AddHandler FormClosed, AddressOf OnFormClosed

        radioButton8by8.Checked = True
    End Sub
End Class

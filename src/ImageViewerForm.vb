' Sets up the image viewer form. Every field takes its starting value from BinaryResourceReader at
' a fixed offset, so array lengths, Mat sizes, flags and counters all come from that stored data
' when the form is built. On Load the form lists the serial ports, builds the output folders under
' the application's startup path and creates any that are missing, draws the heat bar, refreshes
' the selection, and derives the two alarm thresholds from the limit and hysteresis controls.
' Last, it starts a thread-pool timer that calls HandleCaptureTick, so capture ticks can begin
' only after all the earlier loading steps have run.
Imports System.IO
Imports System.Drawing.Imaging
Imports OpenCvSharp.Blob
Imports OpenCvSharp
Imports System.Threading
Partial Public NotInheritable Class ImageViewerForm
    Inherits System.Windows.Forms.Form

#Region "parameter and object"
    ''' <summary>
    ''' CUShort throws OverflowException if the stored value is negative or above 65535, and that
    ''' would stop the form from being constructed.
    ''' </summary>
    Private _requestInterval As UInt16 = CUShort(BinaryResourceReader.ReadInt32(6724))
    Private _imageSize As UInt16 = CUShort(BinaryResourceReader.ReadInt32(6728))
    ''' <summary>
    ''' The delegate is created with the form's fields so that the timer built in OnFormLoad can be
    ''' given it directly.
    ''' </summary>
    Private _captureTimerCallback As New TimerCallback(AddressOf HandleCaptureTick)
    Private _logSequence As Integer = BinaryResourceReader.ReadInt32(6732)
    Private _requestMode As Byte = CByte(BinaryResourceReader.ReadInt32(6736))
    ''' <summary>
    ''' VB's New T(n) gives an upper bound of n, so the stored value minus one is used as the bound.
    ''' A stored 4 gives four elements, and a stored 0 gives an empty array. The other arrays follow
    ''' the same rule.
    ''' </summary>
    Private _packetBuffer() As Byte = New Byte(BinaryResourceReader.ReadInt32(6740) - 1) {}
    ''' <summary>
    ''' Flags are stored as integers, and any nonzero value reads as True.
    ''' </summary>
    Private _hasFrame As Boolean = (BinaryResourceReader.ReadInt32(6744) <> 0)
    Private _logFileOpen As Boolean = (BinaryResourceReader.ReadInt32(6748) <> 0)
    ''' <summary>
    ''' OpenCvSharp's Size takes width first and then height.
    ''' </summary>
    Private _gaussianKernel As New OpenCvSharp.Size(BinaryResourceReader.ReadInt32(6752), BinaryResourceReader.ReadInt32(6756))
    Private _regionPoints() As OpenCvSharp.Point = New OpenCvSharp.Point(BinaryResourceReader.ReadInt32(6760) - 1) {}
    Private _areaMaxTextPoint As New OpenCvSharp.Point(BinaryResourceReader.ReadInt32(6764), BinaryResourceReader.ReadInt32(6768))
    Private _areaMinTextPoint As New OpenCvSharp.Point(BinaryResourceReader.ReadInt32(6772), BinaryResourceReader.ReadInt32(6776))
    Private _markerIds() As Integer = New Integer(BinaryResourceReader.ReadInt32(6780) - 1) {}
    Private _isRecording As Boolean = (BinaryResourceReader.ReadInt32(6784) <> 0)
    Private _isMirrored As Boolean = (BinaryResourceReader.ReadInt32(6788) <> 0)
    ''' <summary>
    ''' OpenCvSharp's Mat constructor takes rows first, then columns, then the element type. This
    ''' one holds one 8-bit channel per pixel.
    ''' </summary>
    Private _levels16 As New Mat(BinaryResourceReader.ReadInt32(6792), BinaryResourceReader.ReadInt32(6796), MatType.CV_8UC1)
    Private _levels8 As New Mat(BinaryResourceReader.ReadInt32(6800), BinaryResourceReader.ReadInt32(6804), MatType.CV_8UC1)
    Private _heatBarLevels As New Mat(BinaryResourceReader.ReadInt32(6808), BinaryResourceReader.ReadInt32(6812), MatType.CV_8UC1)
    ''' <summary>
    ''' Unlike the level mats above, the heat bar has three 8-bit channels, so it can hold colour.
    ''' </summary>
    Private _heatBar As New Mat(BinaryResourceReader.ReadInt32(6816), BinaryResourceReader.ReadInt32(6820), MatType.CV_8UC3)
    ''' <summary>
    ''' Every pixel of the frame starts as the Scalar built from the three stored doubles.
    ''' </summary>
    Private _frame As New Mat(BinaryResourceReader.ReadInt32(6824), BinaryResourceReader.ReadInt32(6828), MatType.CV_8UC3, New Scalar(BinaryResourceReader.ReadDouble(6832), BinaryResourceReader.ReadDouble(6840), BinaryResourceReader.ReadDouble(6848)))

    Private _areaRecords() As LevelSample = New LevelSample(BinaryResourceReader.ReadInt32(6856) - 1) {}
    ''' <summary>
    ''' CByte throws OverflowException for stored values outside 0 to 255. The same holds for the
    ''' other Byte fields.
    ''' </summary>
    Private _alarmSounding As Byte = CByte(BinaryResourceReader.ReadInt32(6860))
    Private _auditFileOpen As Boolean = (BinaryResourceReader.ReadInt32(6864) <> 0)
    Private _minHistory() As Single = New Single(BinaryResourceReader.ReadInt32(6868) - 1) {}
    Private _maxHistory() As Single = New Single(BinaryResourceReader.ReadInt32(6872) - 1) {}
    Private _historyFull As Boolean = (BinaryResourceReader.ReadInt32(6876) <> 0)
    Private _historyIndex As Byte = CByte(BinaryResourceReader.ReadInt32(6880))
    Private _filterIndex As Byte = CByte(BinaryResourceReader.ReadInt32(6884))
    Private _isDragging As Boolean = (BinaryResourceReader.ReadInt32(6888) <> 0)
    ''' <summary>
    ''' These are System.Drawing points for form coordinates. They are separate from the OpenCvSharp
    ''' points above, which is why each type is fully qualified.
    ''' </summary>
    Private _anchorPoint As New System.Drawing.Point
    Private _selectionTopLeft As New System.Drawing.Point
    Private _selectionBottomRight As New System.Drawing.Point
    Private _startX() As Integer = New Integer(BinaryResourceReader.ReadInt32(6892) - 1) {}
    Private _startY() As Integer = New Integer(BinaryResourceReader.ReadInt32(6896) - 1) {}
    Private _endX() As Integer = New Integer(BinaryResourceReader.ReadInt32(6900) - 1) {}
    Private _endY() As Integer = New Integer(BinaryResourceReader.ReadInt32(6904) - 1) {}
    Private _selection As New Rect
    Private _areaLeft() As Integer = New Integer(BinaryResourceReader.ReadInt32(6908) - 1) {}
    Private _areaTop() As Integer = New Integer(BinaryResourceReader.ReadInt32(6912) - 1) {}
    Private _areaRight() As Integer = New Integer(BinaryResourceReader.ReadInt32(6916) - 1) {}
    Private _areaBottom() As Integer = New Integer(BinaryResourceReader.ReadInt32(6920) - 1) {}
    Private _areaColumnSpan() As Byte = New Byte(BinaryResourceReader.ReadInt32(6924) - 1) {}
    Private _areaRowSpan() As Byte = New Byte(BinaryResourceReader.ReadInt32(6928) - 1) {}
    Private _areaFirstCell() As Integer = New Integer(BinaryResourceReader.ReadInt32(6932) - 1) {}
    Private _areaCellCount() As Integer = New Integer(BinaryResourceReader.ReadInt32(6936) - 1) {}
    Private _areaMax() As Integer = New Integer(BinaryResourceReader.ReadInt32(6940) - 1) {}
    Private _areaMin() As Integer = New Integer(BinaryResourceReader.ReadInt32(6944) - 1) {}
    Private _framesPerSecond As Integer = BinaryResourceReader.ReadInt32(6948)
    Private _gridSide As Integer = BinaryResourceReader.ReadInt32(6952)
    Private _iirEnabled As Boolean = (BinaryResourceReader.ReadInt32(6956) <> 0)
    Private _firEnabled As Boolean = (BinaryResourceReader.ReadInt32(6960) <> 0)
#End Region

    Public Sub New()
        ' VB runs every field initializer above before this call, so InitializeRuntimeState sees
        ' the stored values already loaded.
        InitializeRuntimeState()
    End Sub

    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim portName As String
            ' When no serial ports exist, the list stays empty. Setting SelectedIndex to anything
            ' other than -1 then throws ArgumentOutOfRangeException, and the stored message is
            ' shown instead.
            Dim portNames As String() = System.IO.Ports.SerialPort.GetPortNames()
            For Each portName In portNames
                _comPortComboBox.Items.Add(portName)
            Next
            portName = StringHolder.Text
            _comPortComboBox.SelectedIndex = BinaryResourceReader.ReadInt32(168)
        Catch ex As Exception
            MessageBox.Show(StringResourceReader.ReadString(297))
        End Try

        Try
            Dim basePath As String = Application.StartupPath
            ' The paths are joined by plain string concatenation rather than Path.Combine. Each
            ' stored suffix must therefore start with its own separator for the folder to land
            ' inside the startup directory.
            _alarmFolder = basePath & StringResourceReader.ReadString(507)
            _videoFolder = basePath & StringResourceReader.ReadString(520)
            _captureFolder = basePath & StringResourceReader.ReadString(537)
            _logFolder = basePath & StringResourceReader.ReadString(552)
            basePath = StringHolder.Text
            ' Any failure here skips the remaining folders and is shown; loading still continues.
            If Not Directory.Exists(_captureFolder) Then
                ' CreateDirectory also creates any missing parent folders along the path.
                Directory.CreateDirectory(_captureFolder)
            End If
            If Not Directory.Exists(_videoFolder) Then
                Directory.CreateDirectory(_videoFolder)
            End If
            If Not Directory.Exists(_alarmFolder) Then
                Directory.CreateDirectory(_alarmFolder)
            End If
            If Not Directory.Exists(_logFolder) Then
                Directory.CreateDirectory(_logFolder)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' Both calls run before the timer exists, so no capture tick can overlap them.
        DrawHeatBar()
        UpdateSelection()
        ' The alarm switches on below (lower limit - hysteresis) times the scale, for example (20 -
        ' 2) * 10 = 180, as the limit handlers set it. CShort rounds half to even and throws
        ' OverflowException above 32767. Nothing here catches that exception.
        _lowAlarmLevel = CShort((numericUpDownAlarmLowerlimit.Value - numericUpDownHysteresis.Value) * BinaryResourceReader.ReadInt32(172))
        ' The upper level is (upper limit + hysteresis) times the scale, for example (80 + 2) * 10 =
        ' 820.
        _highAlarmLevel = CShort((numericUpDownAlamUpperlimit.Value + numericUpDownHysteresis.Value) * BinaryResourceReader.ReadInt32(176))
        numericUpDownComPeriod.Value = BinaryResourceReader.ReadInt32(180)
        numericUpDownComPeriod.Value = BinaryResourceReader.ReadInt32(184)

        Try
            ' The arguments are the callback, a Boolean state, the due time and the period, both
            ' in milliseconds. Callbacks run on thread-pool threads, so HandleCaptureTick must
            ' marshal any UI access. The field reference keeps the timer alive.
            _captureTimer = New System.Threading.Timer(_captureTimerCallback, BinaryResourceReader.ReadInt32(188) <> 0, BinaryResourceReader.ReadInt32(192), BinaryResourceReader.ReadInt32(196))
        Catch ex As Exception
        End Try
    End Sub
End Class

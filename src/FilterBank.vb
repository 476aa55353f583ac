''' <summary>
''' A per-channel tapped filter built on ring buffers. Initialize sizes the Channels array from its
''' argument, allocates each channel's sample array and fills it using values read from
''' BinaryResourceReader. Push stores a sample and moves that channel's WritePosition with
''' wraparound. ComputeOutput walks back from WritePosition, multiplying samples by Coefficients and
''' summing.
''' </summary>
Module FilterBank
    Public Structure ChannelBuffer
        Public Samples() As Double
        Public WritePosition As Integer
    End Structure
    Public Channels() As ChannelBuffer
    Public SampleCount As Integer
    ''' <summary>
    ''' CByte throws OverflowException if the read value is outside 0 to 255.
    ''' </summary>
    Dim TapCount As Byte = CByte(BinaryResourceReader.ReadInt32(0))
    Dim Coefficients() As Double = {BinaryResourceReader.ReadDouble(8), BinaryResourceReader.ReadDouble(16), BinaryResourceReader.ReadDouble(24), BinaryResourceReader.ReadDouble(32), BinaryResourceReader.ReadDouble(40)}
    Public Sub Initialize(ByVal a As UInt32)
        Dim b As Integer
        Dim c As Integer

        Dim d As UInt32
        ' This is UInt32 arithmetic, so a result that is negative or too large throws
        ' OverflowException under VB's default checked arithmetic.
        d = a * a - BinaryResourceReader.ReadInt32(48)
        ReDim Channels(CInt(d) + BinaryResourceReader.ReadInt32(52) - 1)
        SampleCount = BinaryResourceReader.ReadInt32(56)

        For b = BinaryResourceReader.ReadInt32(60) To CInt(d) Step BinaryResourceReader.ReadInt32(68)
            With Channels(b)
                .Samples = ArrayHelper.CreateDoubleArray(BinaryResourceReader.ReadInt32(64))
            End With
        Next
        ' This presets the sample slots and the write index of each channel before any Push.
        For b = BinaryResourceReader.ReadInt32(72) To CInt(d) Step BinaryResourceReader.ReadInt32(100)
            For c = BinaryResourceReader.ReadInt32(80) To TapCount - BinaryResourceReader.ReadInt32(76) Step BinaryResourceReader.ReadInt32(92)
                Channels(b).Samples(c) = BinaryResourceReader.ReadDouble(84)
            Next
            Channels(b).WritePosition = BinaryResourceReader.ReadInt32(96)
        Next
        b = BinaryResourceReader.ReadInt32(104)
        c = BinaryResourceReader.ReadInt32(108)
        d = CUInt(BinaryResourceReader.ReadInt32(112))
    End Sub

    Public Sub Push(ByVal a As Double, ByVal b As Integer)
        Channels(b).Samples(Channels(b).WritePosition) = a
        Channels(b).WritePosition += BinaryResourceReader.ReadInt32(116)
        ' The write index wraps once it passes the bound, so older samples are overwritten in a
        ' ring.
        If Not Channels(b).WritePosition <= BinaryResourceReader.ReadInt32(120) Then
            Channels(b).WritePosition = BinaryResourceReader.ReadInt32(124)
        End If
    End Sub
    Public Function ComputeOutput(ByVal a As Integer) As Short
        Dim b As Double
        Dim c As Integer
        c = Channels(a).WritePosition

        For d As Integer = BinaryResourceReader.ReadInt32(132) To TapCount - BinaryResourceReader.ReadInt32(128) Step BinaryResourceReader.ReadInt32(144)
            ' At zero the index wraps to the top of the tap range instead of going negative.
            If Not c = 0 Then
                c -= BinaryResourceReader.ReadInt32(136)
            Else
                c = TapCount - BinaryResourceReader.ReadInt32(140)
            End If
            b += Channels(a).Samples(c) * Coefficients(d)
        Next
        c = BinaryResourceReader.ReadInt32(148)
        ' Math.Round rounds halves to even, so 2.5 gives 2. CShort throws if the sum is outside
        ' -32768 to 32767.
        Return CShort(Math.Round(b))

    End Function

End Module

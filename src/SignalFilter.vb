''' <summary>
''' Runs a recursive per-channel filter over integer samples and keeps each channel's input and
''' output history between calls. Initialize must run first: it sizes Channels from the square of
''' channelCount and fills every channel's history with starting values. FilterSample then moves one
''' channel's history along, stores the new input, and forms the output as numerator-weighted inputs
''' minus denominator-weighted earlier outputs. All channels share one filter order and one
''' coefficient set.
''' </summary>
Friend Module SignalFilter

    ''' <summary>
    ''' In each element, Inputs holds input samples and Outputs holds outputs, as FilterSample
    ''' writes them.
    ''' </summary>
    Public Channels As FilterChannel()
    ''' <summary>
    ''' CByte throws OverflowException if the stored value is outside 0 to 255.
    ''' </summary>
    Private _filterOrder As Byte = CByte(BinaryResourceReader.ReadInt32(7092))
    Public SampleCount As Integer
    ''' <summary>
    ''' Indexed up to _filterOrder, so this array and _denominator must hold _filterOrder + 1
    ''' coefficients.
    ''' </summary>
    Private _numerator As Double() = {BinaryResourceReader.ReadDouble(7096), BinaryResourceReader.ReadDouble(7104)}
    Private _denominator As Double() = {BinaryResourceReader.ReadDouble(7112), BinaryResourceReader.ReadDouble(7120)}

    Public Sub Initialize(ByVal channelCount As UInteger)
        Dim i, j As Integer
        ' If the subtraction goes below zero, CUInt throws OverflowException.
        Dim lastChannel As UInteger = CUInt(channelCount * channelCount - BinaryResourceReader.ReadInt32(6964))

        Channels = New FilterChannel(CInt(lastChannel) + BinaryResourceReader.ReadInt32(6968) - 1) {}
        SampleCount = BinaryResourceReader.ReadInt32(6972)

        For i = BinaryResourceReader.ReadInt32(6976) To CInt(lastChannel) Step BinaryResourceReader.ReadInt32(6988)
            ' FilterChannel is a Structure, so assigning through Channels(i) changes the array
            ' element itself; a local copy would not.
            Channels(i).Outputs = New Double(BinaryResourceReader.ReadInt32(6980) - 1) {}
            Channels(i).Inputs = New Double(BinaryResourceReader.ReadInt32(6984) - 1) {}
        Next

        For i = BinaryResourceReader.ReadInt32(6992) To CInt(lastChannel) Step BinaryResourceReader.ReadInt32(7020)
            For j = BinaryResourceReader.ReadInt32(6996) To _filterOrder Step BinaryResourceReader.ReadInt32(7016)
                Channels(i).Outputs(j) = BinaryResourceReader.ReadDouble(7000)
                Channels(i).Inputs(j) = BinaryResourceReader.ReadDouble(7008)
            Next
        Next

        i = BinaryResourceReader.ReadInt32(7024)
        j = BinaryResourceReader.ReadInt32(7028)
        lastChannel = CUInt(BinaryResourceReader.ReadInt32(7032))
    End Sub

    Public Function FilterSample(ByVal input As Integer, ByVal channel As Integer) As Short
        Dim tap As Short

        ' Each history slot takes its neighbour's value, so the copy order decides whether old
        ' values survive until they are copied.
        For tap = _filterOrder To BinaryResourceReader.ReadInt32(7048) Step BinaryResourceReader.ReadInt32(7044)
            Channels(channel).Inputs(tap) = Channels(channel).Inputs(tap - BinaryResourceReader.ReadInt32(7036))
            Channels(channel).Outputs(tap) = Channels(channel).Outputs(tap - BinaryResourceReader.ReadInt32(7040))
        Next

        Channels(channel).Inputs(BinaryResourceReader.ReadInt32(7052)) = input
        Channels(channel).Outputs(BinaryResourceReader.ReadInt32(7056)) = _numerator(BinaryResourceReader.ReadInt32(7060)) * Channels(channel).Inputs(BinaryResourceReader.ReadInt32(7064))

        Dim k As Short
        For k = BinaryResourceReader.ReadInt32(7068) To _filterOrder Step BinaryResourceReader.ReadInt32(7076)
            ' Subtracting the weighted earlier outputs feeds past results back into the new
            ' output.
            Channels(channel).Outputs(BinaryResourceReader.ReadInt32(7072)) += _numerator(k) * Channels(channel).Inputs(k) - _denominator(k) * Channels(channel).Outputs(k)
        Next

        tap = CShort(BinaryResourceReader.ReadInt32(7080))
        k = CShort(BinaryResourceReader.ReadInt32(7084))

        ' CShort rounds to the nearest whole number, with ties going to even, and throws
        ' OverflowException outside -32768 to 32767.
        Return CShort(Channels(channel).Outputs(BinaryResourceReader.ReadInt32(7088)))
    End Function

    Public Structure FilterChannel
        Public Outputs As Double()
        Public Inputs As Double()
    End Structure

End Module

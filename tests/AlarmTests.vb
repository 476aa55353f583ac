Imports System.IO.Ports

Public Class AlarmTests
    ''' <summary>
    ''' Packs _alarmRaised and _alarmSounding, in that order, into two bytes, so each step checks
    ''' both flags with one Assert.Equal.
    ''' </summary>
    Private Shared Function State(form As ImageViewerForm) As Byte()
        Return {CByte(Field(form, "_alarmRaised")), CByte(Field(form, "_alarmSounding"))}
    End Function

    <Fact>
    Public Sub UpperLimitRaisesOnceAndHysteresisClears()
        ' Readings(400) arrives before the upper limit is lowered to 30, so the first assertion
        ' checks that area 1 raises nothing at the limit the form starts with.
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Using feed As SerialPort = OpenFeed()
            form.checkBoxHighArea1.Checked = True
            Deliver(form, feed, Reply(8, Readings(400)))
            Assert.Equal({0, 0}, State(form))
            form.numericUpDownAlamUpperlimit.Value = 30
            Deliver(form, feed, Reply(8, Readings(300)))
            Assert.Equal({0, 0}, State(form))
            ' Readings(300) leaves both flags clear and Readings(320) raises both, so the limit of
            ' 30 is crossed between those two readings.
            Deliver(form, feed, Reply(8, Readings(320)))
            Assert.Equal({1, 1}, State(form))
            ' Clearing only _alarmSounding and then delivering 320 again shows that a reading over
            ' the limit does not sound the alarm a second time while _alarmRaised is still 1.
            GetType(ImageViewerForm).GetField("_alarmSounding", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, CByte(0))
            Deliver(form, feed, Reply(8, Readings(320)))
            ' Readings(295) keeps _alarmRaised at 1 and Readings(285) clears it, so the raised
            ' state lasts until the reading falls further below the limit than 295.
            Deliver(form, feed, Reply(8, Readings(295)))
            Assert.Equal({1, 0}, State(form))
            Deliver(form, feed, Reply(8, Readings(285)))
            Assert.Equal({0, 0}, State(form))

            ' With the sound-off box checked, a reading over the limit still sets _alarmRaised but
            ' leaves _alarmSounding at 0.
            form.checkBoxAlarmSoundOff.Checked = True
            Deliver(form, feed, Reply(8, Readings(320)))
            Assert.Equal({1, 0}, State(form))
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub LowerLimitRaisesAndSaveAlarmWritesTheFrame()
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Dim folder As String = CStr(Field(form, "_alarmFolder"))
        ' Counting the existing alarm_*.png files first lets the final check require exactly one
        ' new file, whatever the folder already holds.
        Dim before As Integer = IO.Directory.GetFiles(folder, "alarm_*.png").Length
        Using feed As SerialPort = OpenFeed()
            form.numericUpDownAlarmLowerlimit.Value = 20
            form.checkBoxLowArea1.Checked = True
            form.checkBoxSaveAlarm.Checked = True
            Deliver(form, feed, Reply(8, Readings(180)))
            Assert.Equal({1, 1}, State(form))
            ' The stop button clears _alarmSounding but leaves _alarmRaised at 1.
            form.btComStop.PerformClick()
            Assert.Equal({1, 0}, State(form))
        End Using
        Assert.Equal(before + 1, IO.Directory.GetFiles(folder, "alarm_*.png").Length)
        CloseAnswering(form, DialogResult.Yes)
    End Sub
End Class

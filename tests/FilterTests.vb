Imports System.IO.Ports

''' <summary>
''' The step below reaches 350 on its fifth sample, so five equal pushes are enough to leave no
''' older value in the output.
''' </summary>
Public Class FilterTests
    <Fact>
    Public Sub FirSettlesOnAConstantAndSmoothsAStep()
        Dim form As ImageViewerForm = OpenForm()
        For i As Integer = 1 To 5
            FilterBank.Push(250, 3)
        Next
        Assert.Equal(250S, FilterBank.ComputeOutput(3))
        Dim stepped As New List(Of Short)
        For i As Integer = 1 To 6
            FilterBank.Push(350, 3)
            stepped.Add(FilterBank.ComputeOutput(3))
        Next
        ' The outputs climb by 10, 20, 40, 20 and 10, which together make the whole step of 100,
        ' so the middle sample of the window counts most.
        Assert.Equal(New Short() {260, 280, 320, 340, 350, 350}, stepped.ToArray())
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub IirSettlesOnAConstantAndSmoothsAStep()
        Dim form As ImageViewerForm = OpenForm()
        Dim output As Short
        ' FilterSample keeps its state between calls, so forty samples are given to let the output
        ' settle on 250 before the step.
        For i As Integer = 1 To 40
            output = SignalFilter.FilterSample(250, 3)
        Next
        Assert.Equal(250S, output)
        Dim stepped As New List(Of Short)
        For i As Integer = 1 To 40
            stepped.Add(SignalFilter.FilterSample(350, 3))
        Next
        ' The first 350 moves the output a fifth of the way, to 250 plus 20. It then keeps rising
        ' and reaches 350 within forty samples.
        Assert.Equal(270S, stepped(0))
        Assert.True(stepped(1) > stepped(0) AndAlso stepped(2) > stepped(1) AndAlso stepped(2) < 330)
        Assert.Equal(350S, stepped.Last())
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub FilterBoxesTurnSmoothingOnAfterWarmUpAndOff()
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Using feed As SerialPort = OpenFeed()
            form.checkBoxFir.Checked = True
            For i As Integer = 1 To 3
                Deliver(form, feed, Reply(8, Readings(250)))
            Next
            Deliver(form, feed, Reply(8, Readings(350)))
            ' The fourth frame still shows the unsmoothed maximum, 350 over ten. Only the fifth
            ' frame comes out smoothed, as 280, the same value as the FIR step's second output
            ' above.
            Assert.Equal("35", form.lbPixelMax.Text)
            Deliver(form, feed, Reply(8, Readings(350)))
            Assert.Equal("28", form.lbPixelMax.Text)
            form.checkBoxFir.Checked = False
            Deliver(form, feed, Reply(8, Readings(250)))
            Assert.Equal("25", form.lbPixelMax.Text)

            form.checkBoxIir.Checked = True
            For i As Integer = 1 To 15
                Deliver(form, feed, Reply(8, Readings(250)))
            Next
            Deliver(form, feed, Reply(8, Readings(350)))
            ' The first 350 after enabling IIR shows 27, which matches the 270 expected as the
            ' first value of the IIR step test.
            Assert.Equal("27", form.lbPixelMax.Text)
            form.checkBoxIir.Checked = False
            Deliver(form, feed, Reply(8, Readings(350)))
            Assert.Equal("35", form.lbPixelMax.Text)
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub
End Class

Imports System.IO
Imports QSICameraLib
Imports Xunit

Public Class Form1Tests

    ''' <summary>
    ''' Every test that starts from a connected camera uses this helper; the caller owns the
    ''' returned form and disposes it through its Using block.
    ''' </summary>
    Private Shared Function Connected() As Form1
        Dim f As Form1 = NewForm()
        f.connectButton.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub StartShowsDriverAndSetPointAndBlankReadouts()
        Using f As Form1 = NewForm()
            Assert.Equal(Camera(f).DriverInfo, f.versionTextBox.Text)
            Assert.Equal(10D, f.ccdTempUpDown.Value)
            ' OnTick is raised by reflection instead of waiting for the timer's interval, so the
            ' test is deterministic; while disconnected the tick must leave the temperature
            ' readout empty.
            Raise(f.tempTimer, "OnTick", EventArgs.Empty)
            Assert.Equal("", f.ccdTempTextBox.Text)
            Assert.False(f.exposeButton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectFillsTheCameraAndDisconnectClearsIt()
        Using f As Form1 = Connected()
            Dim cam As CCDCameraClass = Camera(f)
            Assert.True(cam.Connected)
            Assert.Equal("Disconnect", f.connectButton.Text)
            Assert.Equal(cam.Description, f.descTextBox.Text)
            Assert.Equal(cam.Name, f.nameTextBox.Text)
            Assert.Equal(cam.SerialNumber, f.serialTextBox.Text)
            Assert.Equal(cam.ModelNumber, f.modelNumberTextBox.Text)
            ' SetCCDTemperature is a Double and NumericUpDown.Value is a Decimal, so the camera
            ' value is converted with CDec before comparing.
            Assert.Equal(CDec(cam.SetCCDTemperature), f.ccdTempUpDown.Value)
            ' The combo box holds one entry per filter name that the camera reports.
            Assert.Equal(cam.Names.Length, f.filterWheelComboBox.Items.Count)
            Assert.True(f.northButton.Enabled AndAlso f.exposeButton.Enabled AndAlso f.ManualShutterCheckBox.Enabled)

            ' Manual shutter mode is switched on before disconnecting, so the test also checks
            ' that disconnecting turns that mode off in the camera.
            f.ManualShutterCheckBox.Checked = True
            f.connectButton.PerformClick()
            Assert.False(cam.Connected)
            Assert.False(cam.ManualShutterMode)
            Assert.Equal("", f.serialTextBox.Text)
            Assert.Equal(0, f.filterWheelComboBox.Items.Count)
            Assert.False(f.northButton.Enabled OrElse f.exposeButton.Enabled OrElse f.ManualShutterCheckBox.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ExposeShowsTheStretchedImage()
        Using f As Form1 = Connected()
            ' The control takes the Decimal 0.2D, and the camera later reports the same duration
            ' as the Double 0.2.
            f.exposureUpDown.Value = 0.2D
            f.exposeButton.PerformClick()
            Dim cam As CCDCameraClass = Camera(f)
            Assert.Equal(0.2, cam.LastExposureDuration)
            Assert.True(cam.LastExposureLight)
            ' The shown image is copied into a new Bitmap so that GetPixel can be called on it,
            ' and its width must match the camera's column count.
            Dim bmp As New Bitmap(f.pictureBox1.Image)
            Assert.Equal(cam.NumX, bmp.Width)
            ' Stars lie far above mean + 3 deviations and so show white; the bias shows grey.
            Assert.Equal(255, bmp.GetPixel(7, 11).R)
            Assert.InRange(bmp.GetPixel(0, 0).R, 1, 254)

            ' A long light frame saturates every pixel: a uniform frame, which shows black.
            cam.StartExposure(400, True)
            ' StartExposure bypasses the expose button, so the private showImage is invoked by
            ' reflection to redraw the picture box from the new frame.
            GetType(Form1).GetMethod("showImage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
            Assert.Equal(0, New Bitmap(f.pictureBox1.Image).GetPixel(7, 11).R)
        End Using
    End Sub

    <Fact>
    Public Sub SaveImageWritesTheShownImageAsTiff()
        ' The file is deleted first so that a file left by an earlier run cannot pass the format
        ' check.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "q4.tif")
        File.Delete(path)
        Using f As Form1 = Connected()
            f.exposeButton.PerformClick()
            Dim seen = Dialogs(Sub() f.saveImageButton.PerformClick(),
                               Sub(d) Answer(f.saveFileDialog, path))
            ' Exactly one modal window, the save dialog, must open; an extra message box would
            ' fail this assertion.
            Assert.Single(seen)
            ' Image.FromFile keeps the file locked until the image is disposed, so it is wrapped
            ' in Using.
            Using img As Image = Image.FromFile(path)
                Assert.Equal(Imaging.ImageFormat.Tiff, img.RawFormat)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SaveImageWithoutCameraOrImageGivesItsMessage()
        Using f As Form1 = NewForm()
            ' Each captured message box is listed as "caption: message". The first click has no
            ' camera; after connecting, no exposure has been taken yet.
            Assert.Equal({"No Image: Camera no connected"}, Dialogs(Sub() f.saveImageButton.PerformClick()))
            f.connectButton.PerformClick()
            Assert.Equal({"No Image: No image available to save"}, Dialogs(Sub() f.saveImageButton.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub SetupOpensTheCameraDialog()
        Using f As Form1 = NewForm()
            ' The setup window exposes no message text, so nothing follows the caption and the
            ' colon.
            Assert.Equal("Camera Setup: ", Assert.Single(Dialogs(Sub() f.setupButton.PerformClick())))
        End Using
    End Sub

    <Fact>
    Public Sub CoolerSettingsReachTheCameraAndTicksShowItsReadings()
        Using f As Form1 = Connected()
            Dim cam As CCDCameraClass = Camera(f)
            ' Setting these properties fires the controls' change handlers at once, so the camera
            ' values update without any clicks.
            f.coolerOnCheckBox.Checked = True
            f.ccdTempUpDown.Value = -20D
            Assert.True(cam.CoolerOn)
            Assert.Equal(-20.0, cam.SetCCDTemperature)
            Raise(f.tempTimer, "OnTick", EventArgs.Empty)
            Assert.Equal(String.Format("{0:F1} C", cam.CCDTemperature), f.ccdTempTextBox.Text)
            Assert.Equal(String.Format("{0:F1} C", cam.HeatSinkTemperature), f.heatsinkTextBox.Text)
            Assert.Equal(String.Format("{0:F1} %", cam.CoolerPower), f.PowerTextBox.Text)
            ' A non-zero power reading confirms that the cooler is drawing power once it has been
            ' switched on.
            Assert.NotEqual("0.0 %", f.PowerTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GuiderButtonsPulseWhilePressed()
        Using f As Form1 = Connected()
            Dim cam As CCDCameraClass = Camera(f)
            Dim buttons = {f.northButton, f.southButton, f.eastButton, f.westButton}
            Dim ways = {GuideDirections.guideNorth, GuideDirections.guideSouth, GuideDirections.guideEast, GuideDirections.guideWest}
            For i As Integer = 0 To 3
                ' The same left-button event at (5, 5) is used for both press and release, and the
                ' guide pulse runs only while the button is held.
                Dim e As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
                Raise(buttons(i), "OnMouseDown", e)
                Assert.Equal(ways(i), cam.GuideDirection)
                Assert.Equal(5000, cam.GuideDuration)
                Raise(buttons(i), "OnMouseUp", e)
                Assert.Equal(0, cam.GuideDuration)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub PickingAFilterMovesTheWheel()
        Using f As Form1 = Connected()
            ' The selected index is passed to the camera as the wheel Position, a Short.
            f.filterWheelComboBox.SelectedIndex = 3
            Assert.Equal(3S, Camera(f).Position)
        End Using
    End Sub

    <Fact>
    Public Sub ManualShutterModeOpensAndClosesTheShutter()
        Using f As Form1 = Connected()
            Dim cam As CCDCameraClass = Camera(f)
            f.ManualShutterCheckBox.Checked = True
            Assert.True(cam.ManualShutterMode)
            ' A single button toggles the shutter, and its caption shows the next action.
            f.ShutterControlButton.PerformClick()
            Assert.True(cam.ManualShutterOpen)
            Assert.Equal("Close", f.ShutterControlButton.Text)
            f.ShutterControlButton.PerformClick()
            Assert.False(cam.ManualShutterOpen)
            ' Leaving manual mode must both clear the camera setting and disable the shutter
            ' button.
            f.ManualShutterCheckBox.Checked = False
            Assert.False(cam.ManualShutterMode)
            Assert.False(f.ShutterControlButton.Enabled)
        End Using
    End Sub

End Class

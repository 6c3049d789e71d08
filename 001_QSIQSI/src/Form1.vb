' Drives a QSI CCD camera through one driver object, cam, that all handlers share; most of them do
' nothing, or show an error, unless cam.Connected is True. Connecting fills the info boxes and
' turns on only the controls for features the camera reports: shutter, cooler, filter wheel and
' pulse guiding. Disconnecting clears and disables them again. An exposure blocks until the driver
' reports an image or an error; showImage then stretches the Int32 pixel array into a gray bitmap
' held in bmp, and the save handler writes that bitmap as TIFF. A timer polls temperatures and
' cooler power, and the remaining handlers pass control changes straight to the driver.
Option Explicit On

Imports QSICameraLib

Partial Public Class Form1

    ' Instance variables
    Private cam As CCDCameraClass 'The camera itself
    ''' <summary>
    ''' Nothing until showImage first runs; each new exposure replaces it, and the same object is
    ''' also what pictureBox1 displays.
    ''' </summary>
    Private bmp As Bitmap 'The image we obtain from the camera 

   
    'Constructor - Initialise the control values to sensible defaults - initialise QSI camera driver
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Start tick events for cooler temperature readout 
        cam = New CCDCameraClass
        ' The timer runs from startup; until a connection exists each tick only blanks the
        ' readouts.
        tempTimer.Start()
        ' Its state becomes the second argument of StartExposure, so exposures open the shutter by
        ' default.
        openShutterCheckBox.CheckState = CheckState.Checked
        versionTextBox.Text = cam.DriverInfo
        ' This raises ccdTempUpDown_ValueChanged, which does nothing while disconnected, so the
        ' default is not sent to the camera here.
        ccdTempUpDown.Value = 10
        ' Stays off until a connection to a camera that has a shutter turns it on.
        ManualShutterCheckBox.Enabled = False

    End Sub

    'Save image
    Private Sub saveImageButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveImageButton.Click

        ' A bitmap may already be held, but saving still requires a live connection.
        If cam.Connected Then

            'Do not try to save an image while the camera reports an error
            If cam.CameraState = CameraStateEnum.CameraError Then
                Return
            End If

            Try
                ' Throwing here uses the same catch as a failed bmp.Save, so both cases show the
                ' "No image available to save" message.
                If bmp Is Nothing Then
                    Throw New Exception("No Image")
                End If

                saveFileDialog.Filter = "*.tif|*.*"
                saveFileDialog.AddExtension = True
                saveFileDialog.DefaultExt = ".tif"
                ' Cancelling the dialog saves nothing and shows no message.
                Dim res As DialogResult = saveFileDialog.ShowDialog()
                If res = Windows.Forms.DialogResult.OK Then
                    bmp.Save(saveFileDialog.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
                End If

            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                MessageBox.Show("No image available to save", "No Image", MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
            End Try
        Else
            MessageBox.Show("Camera no connected", "No Image", MessageBoxButtons.OK, _
                       MessageBoxIcon.Error)
        End If
    End Sub
    'Connect or disconnect from the camera
    Private Sub connectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles connectButton.Click


        'Disconnect 
        If cam.Connected Then

            connectButton.Text = "Connect"
            descTextBox.Text = ""
            nameTextBox.Text = ""
            serialTextBox.Text = ""
            modelNumberTextBox.Text = ""
            filterWheelComboBox.Items.Clear()
            filterWheelComboBox.Text = ""
            northButton.Enabled = False
            southButton.Enabled = False
            eastButton.Enabled = False
            westButton.Enabled = False
            exposeButton.Enabled = False
            filterWheelComboBox.Enabled = False
            ManualShutterCheckBox.Enabled = False
            ' Unchecking raises ManualShutterCheckBox_CheckedChanged, which acts only while
            ' cam.Connected is still True; these steps therefore come before the link is dropped
            ' below.
            ManualShutterCheckBox.Checked = False
            cam.ManualShutterMode = False
            ShutterControlButton.Enabled = False
            'Close this connection to the camera
            cam.Connected = False

        Else ' Connect

            Try

                'Create a link to the camera
                cam.Connected = True

                ' Setting Connected can leave it False without throwing; in that case nothing is
                ' enabled and no message is shown.
                If cam.Connected Then

                    connectButton.Text = "Disconnect"
                    descTextBox.Text = cam.Description()
                    nameTextBox.Text = cam.Name()
                    serialTextBox.Text = cam.SerialNumber()
                    modelNumberTextBox.Text = cam.ModelNumber()
          
                    ' Manual shutter fucntion 
                    If cam.HasShutter Then
                        ManualShutterCheckBox.Enabled = True
                    End If
                    'Cooler availability, state, and set temperature
                    If cam.CanSetCCDTemperature Then

                        ' Setting CheckState raises coolerOnCheckBox_CheckedChanged, which is now
                        ' connected and writes the same cooler state back to the camera.
                        If cam.CoolerOn Then
                            coolerOnCheckBox.CheckState = CheckState.Checked
                        Else
                            coolerOnCheckBox.CheckState = CheckState.Unchecked
                        End If
                        ' Likewise raises ccdTempUpDown_ValueChanged, which sends this set point
                        ' back to the camera.
                        ccdTempUpDown.Value = CDec(cam.SetCCDTemperature)

                    End If

                    'Filter wheel configuration
                    If cam.FilterWheelConnected Then
                        If cam.Names.Length > 0 Then

                            filterWheelComboBox.Items.Clear()
                            ' Names is an untyped Array, so each entry is read with GetValue and
                            ' cast to String; combo item i corresponds to filter position i.
                            For i As Int32 = 0 To cam.Names.GetLength(0) - 1
                                filterWheelComboBox.Items.Add(DirectCast(cam.Names.GetValue(i), String))
                            Next i
                            ' Selecting the camera's current zero-based position raises
                            ' SelectedIndexChanged, which sends that same position back to the
                            ' driver.
                            filterWheelComboBox.SelectedIndex = cam.Position
                            filterWheelComboBox.Enabled = True
                        End If
                    End If

                    'Guider buttons
                    If cam.CanPulseGuide Then
                        northButton.Enabled = True
                        southButton.Enabled = True
                        eastButton.Enabled = True
                        westButton.Enabled = True
                    End If

                    exposeButton.Enabled = True

                End If

            Catch ex As Exception

                Console.WriteLine(ex.ToString())
                MessageBox.Show("Cannot connect to camera", "Connection", MessageBoxButtons.OK, _
                  MessageBoxIcon.Error)

            End Try

        End If

    End Sub

    ' Show the image on the form
    Private Sub showImage()
        Dim i, J, W, H As Int32
        Dim sum, sumSq, Mean, StdDev, B0, W0, Scale As Double
        Dim Rng As Double

        ' Dimension 0 is taken as width and dimension 1 as height, so pixels are indexed (x, y)
        ' everywhere below.
        If cam.ImageArray.Rank <> 2 Then
            MessageBox.Show("Invalid image array - wrong rank", "Show Image", MessageBoxButtons.OK, _
                     MessageBoxIcon.Error)
            Return
        End If

        W = cam.ImageArray.GetLength(0)
        H = cam.ImageArray.GetLength(1)

        If W = 0 OrElse H = 0 Then
            MessageBox.Show("Invalid image array - wrong size", "Show Image", MessageBoxButtons.OK, _
                      MessageBoxIcon.Error)
            Return
        End If

        ' This cast only works when the driver's array really holds Int32 values.
        Dim pixels As Int32(,) = CType(cam.ImageArray, Int32(,))

        'Set the black and white points to Mean +/- 3 Std
        sum = 0
        sumSq = 0
        Mean = 0
        StdDev = 0

        ' First pass finds the mean; the second sums squared deviations and divides by N-1, giving
        ' the sample standard deviation.
        For J = 0 To H - 1
            For i = 0 To W - 1
                sum += CDbl(pixels(i, J))
            Next
        Next
        Mean = sum / (W * H)

        For J = 0 To H - 1
            For i = 0 To W - 1
                sumSq += ((Mean - CDbl(pixels(i, J))) ^ 2)
            Next
        Next
        StdDev = Math.Sqrt(sumSq / (W * H - 1))
        'Truncate the range to +/- n * Std Devs.

        B0 = Mean - (StdDev * 3)
        ' Black and white points are clamped to 0..65535, the 16-bit pixel range. Example: mean
        ' 1000 and std dev 100 give B0 700, W0 1300, Rng 600 and Scale about 109.2.
        If (B0 < 0) Then
            B0 = 0
        End If
        W0 = Mean + (StdDev * 3)
        If (W0 > 65535) Then
            W0 = 65535
        End If
        Rng = W0 - B0
        ' A uniform frame has no spread; a range of 1 keeps Scale finite and shows it black.
        If (Rng = 0) Then
            Rng = 1
        End If
        Scale = 65535 / Rng

        'Create output bitmap
        bmp = New Bitmap(W, H, Imaging.PixelFormat.Format32bppArgb)
        ' Format32bppArgb rows are exactly Width*4 bytes, so one flat row-major buffer matches the
        ' locked memory with no stride padding.
        Dim Rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim BmpDat As System.Drawing.Imaging.BitmapData = bmp.LockBits(Rect, Imaging.ImageLockMode.ReadWrite, bmp.PixelFormat)
        Dim ptr As IntPtr = BmpDat.Scan0
        Dim Bytes As Int32 = bmp.Width * bmp.Height * 4
        Dim RGB_Values(Bytes - 1) As Byte
        Dim pixVal As Double
        Dim index As Int32
        'Scale the image data to the Bitmap
        For J = 0 To H - 1
            For i = 0 To W - 1
                'For some reason, the pixel data (even thought it comes over as an Int32) 
                'has some spurious data which I can only clean out by round-tripping it to a Byte
                pixVal = CDbl(pixels(i, J))
                ' Continuing the example, pixel 1000 gives (1000-700)*109.2, about 32767, which
                ' becomes about 127.5 after the 255/65535 step and rounds to 128. Pixels at or
                ' below 700 map to 0, and pixels at or above 1300 map to 255.
                pixVal = ((pixVal - B0) * Scale)
                If pixVal < 0 Then
                    pixVal = 0
                End If
                pixVal = (((pixVal * 255) / 65535))
                If pixVal > 255 Then
                    pixVal = 255
                End If
                ' Row-major offset with 4 bytes per pixel; in memory the order is blue, green,
                ' red, alpha. Equal values in all three colour bytes give gray, and alpha 255
                ' makes the pixel opaque.
                index = ((J * W) + i) * 4
                RGB_Values(index) = CByte(pixVal)
                RGB_Values(index + 1) = CByte(pixVal)
                RGB_Values(index + 2) = CByte(pixVal)
                RGB_Values(index + 3) = 255

            Next
        Next
        ' The whole buffer is copied in one call, and the copy must finish before UnlockBits hands
        ' the memory back.
        System.Runtime.InteropServices.Marshal.Copy(RGB_Values, 0, ptr, Bytes)
        bmp.UnlockBits(BmpDat)
        ' The image shown before is released as this one replaces it.
        If pictureBox1.Image IsNot Nothing Then pictureBox1.Image.Dispose()
        pictureBox1.Image = bmp
        ' Forces an immediate repaint, because the calling exposure handler still holds the UI
        ' thread.
        pictureBox1.Update()

    End Sub
    'Camera setup
    Private Sub setupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setupButton.Click

        ' Opens the driver's own setup dialog, whether or not a camera is connected.
        cam.SetupDialog()

    End Sub

    'Exposure
    Private Sub exposeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exposeButton.Click

        If cam.Connected Then

            ' Disabled for the whole exposure so the control also shows that one is in progress.
            exposeButton.Enabled = False

            cam.StartExposure(Convert.ToDouble(exposureUpDown.Value), openShutterCheckBox.CheckState = CheckState.Checked)

            ' This waits on the UI thread, polling every 100 ms; until the image is ready or the
            ' camera reports an error, timer ticks and clicks are not handled.
            While cam.ImageReady = False AndAlso cam.CameraState <> CameraStateEnum.CameraError
                System.Threading.Thread.Sleep(100)
            End While

            ' The wait loop also ends on CameraError, so ImageReady is checked again to tell
            ' success from failure.
            If cam.ImageReady Then
                showImage()
            Else
                MessageBox.Show("Exposure failed", "Exposure", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            exposeButton.Enabled = True

        Else

            MessageBox.Show("Camera not connected", "Exposure", MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)

        End If

    End Sub

    'Display periodic values for temperatures
    Private Sub tempTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tempTimer.Tick


        If cam.Connected Then
            ' F1 formats to one decimal place; for example, -10.04 displays as "-10.0 C".
            ccdTempTextBox.Text = String.Format("{0:F1} C", cam.CCDTemperature)
            heatsinkTextBox.Text = String.Format("{0:F1} C", cam.HeatSinkTemperature)
            PowerTextBox.Text = String.Format("{0:F1} %", cam.CoolerPower)
        Else
            ccdTempTextBox.Text = ""
            heatsinkTextBox.Text = ""
            PowerTextBox.Text = ""
        End If

    End Sub

    'Change cooler status
    Private Sub coolerOnCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coolerOnCheckBox.CheckedChanged
        If cam.Connected Then
            ' Runs for user clicks and also when the connect handler sets CheckState.
            cam.CoolerOn = (coolerOnCheckBox.CheckState = CheckState.Checked)
        End If
    End Sub

    'Change CCD temperature
    Private Sub ccdTempUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ccdTempUpDown.ValueChanged
        If cam.Connected Then
            If cam.CanSetCCDTemperature Then
                ' The up-down control holds a Decimal, which is converted to the Double the driver
                ' property takes.
                cam.SetCCDTemperature = Convert.ToDouble(ccdTempUpDown.Value)
            End If
        End If
    End Sub

    'Nudge the telescope
    Private Sub northButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles northButton.MouseDown
        If cam.Connected Then
            If cam.CanPulseGuide Then
                ' A press requests a 5000 ms pulse north, and the matching MouseUp sends a 0 ms
                ' pulse in the same direction; south, east and west follow the same pair pattern.
                cam.PulseGuide(GuideDirections.guideNorth, 5000)
            End If
        End If
    End Sub

    Private Sub northButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles northButton.MouseUp
        If cam.Connected Then
            If cam.CanPulseGuide Then
                cam.PulseGuide(GuideDirections.guideNorth, 0)
            End If
        End If
    End Sub

    Private Sub southButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles southButton.MouseDown
        If cam.Connected Then
            If cam.CanPulseGuide Then
                cam.PulseGuide(GuideDirections.guideSouth, 5000)
            End If
        End If
    End Sub
    Private Sub southButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles southButton.MouseUp
        If cam.Connected Then
            If cam.CanPulseGuide Then
                cam.PulseGuide(GuideDirections.guideSouth, 0)
            End If
        End If
    End Sub

    Private Sub eastButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles eastButton.MouseDown
        If cam.Connected Then
            If cam.CanPulseGuide Then
                cam.PulseGuide(GuideDirections.guideEast, 5000)
            End If
        End If
    End Sub

    Private Sub eastButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles eastButton.MouseUp
        If cam.Connected Then
            If cam.CanPulseGuide Then
                cam.PulseGuide(GuideDirections.guideEast, 0)
            End If
        End If
    End Sub

    Private Sub westButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles westButton.MouseDown
        If cam.Connected Then
            If cam.CanPulseGuide Then
                cam.PulseGuide(GuideDirections.guideWest, 5000)
            End If
        End If
    End Sub

    Private Sub westButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles westButton.MouseUp
        If cam.Connected Then
            If cam.CanPulseGuide Then
                cam.PulseGuide(GuideDirections.guideWest, 0)
            End If
        End If
    End Sub

    'Change filters
    Private Sub filterWheelComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles filterWheelComboBox.SelectedIndexChanged
        If cam.Connected Then
            ' Repaints the combo box so the new choice shows before the driver call runs.
            filterWheelComboBox.Update()
            ' The zero-based combo index is used directly as the filter position, matching the
            ' order in which Names was loaded.
            cam.Position = CShort(filterWheelComboBox.SelectedIndex)
        End If
    End Sub

   
    'Manual Shutter 
    Private Sub ShutterControlButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShutterControlButton.Click

        ' Only work if manual shutter mode is enabled and the conldtion is fulfilled 

        If cam.Connected AndAlso ManualShutterCheckBox.Checked AndAlso cam.HasShutter Then
            ' The caption is the only record of shutter state: "Open" means the next click opens
            ' the shutter, and the caption flips after each command.
            If ShutterControlButton.Text = "Open" Then
                cam.ManualShutterOpen = True
                ShutterControlButton.Text = "Close"
            Else
                cam.ManualShutterOpen = False
                ShutterControlButton.Text = "Open"
            End If
        End If

    End Sub

    ' Manual Shutter mode 
    Private Sub ManualShutterCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualShutterCheckBox.CheckedChanged

        ' Also reached during disconnect, when the connect handler unchecks the box while the link
        ' is still up; that turns manual mode off and disables the shutter button.
        If cam.Connected AndAlso cam.HasShutter Then
            If ManualShutterCheckBox.Checked Then
                cam.ManualShutterMode = True
                ShutterControlButton.Enabled = True
            Else
                cam.ManualShutterMode = False
                ShutterControlButton.Enabled = False
            End If
        End If

    End Sub

End Class

Imports System.Reflection

Public Class SpaceMouseTests

    ' A 100 x 100 view centred on 100,50 at one pixel a unit, 800 x 600 pixels
    Private Shared Sub SetTestViewport()
        VP = New dViewport With {.Left = 50, .Top = 0, .Width = 100, .Height = 100, .Right = 150, .Bottom = 100,
                                 .CP = New sPoint With {.X = 100, .Y = 50},
                                 .Scale = 1, .PixelScale = 1, .pxWidth = 800, .pxHeight = 600}
        gExtents = New dExtents
    End Sub

    <Fact>
    Public Sub SensorAxisSpeedAndReverseRules()
        Dim f As New frmMain()
        Dim s As New TDxInput.Sensor()
        ' frmMain's WithEvents field is private: the test plugs its own sensor in
        f.GetType().GetProperty("Sensor", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, s)
        s.Translation.X = 100 : s.Translation.Y = -40 : s.Translation.Z = 50
        s.Rotation.X = 7 : s.Rotation.Y = 8 : s.Rotation.Z = 9 : s.Rotation.Angle = 2

        ' Axis 0-2 are the rotation, 3-5 the translation, anything else 0
        Dim GetSensorValue As MethodInfo = f.GetType().GetMethod("GetSensorValue", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim Expected() As Double = {7, 8, 9, 100, -40, 50, 0}
        For i As Integer = 0 To 6
            Assert.Equal(Expected(i), GetSensorValue.Invoke(f, New Object() {i, False}))
        Next
        Assert.Equal(14.0, GetSensorValue.Invoke(f, New Object() {0, True}))

        ' Pan LR on translation X at speed 50: 100 * 50 / 250000 * 800 = 16 px, a tenth of it
        ' passed on as a drag to the right, wherever the view is; pan UD on translation Y reversed:
        ' -(-40 * 50 / 250000 * 600) = 4.8 px; zoom on translation Z at speed 100: factor
        ' 1 + 50 * 100 / 500000 = 1.01
        SPNConfig(1) = New SpaceNavigatorType With {.Axis = 3, .Speed = 50, .Reversed = False}
        SPNConfig(2) = New SpaceNavigatorType With {.Axis = 4, .Speed = 50, .Reversed = True}
        SPNConfig(5) = New SpaceNavigatorType With {.Axis = 5, .Speed = 100, .Reversed = False}
        SetTestViewport()
        f.SensorCheck()
        Assert.Equal(100 - 1.6, VP.CP.X, 3)
        Assert.Equal(50 + 0.48, VP.CP.Y, 3)
        Assert.Equal(100 / 1.01, VP.Width, 3)

        ' A push left pans the other way; no push on Y, no pan on Y
        s.Translation.X = -100 : s.Translation.Y = 0
        SetTestViewport()
        f.SensorCheck()
        Assert.Equal(100 + 1.6, VP.CP.X, 3)
        Assert.Equal(50.0, VP.CP.Y, 3)

        ' Pan LR moved to rotation X (7) and reversed: -(7 * 50 / 250000 * 800) = -1.12 px
        SPNConfig(1) = New SpaceNavigatorType With {.Axis = 0, .Speed = 50, .Reversed = True}
        SPNConfig(5).Reversed = True
        SetTestViewport()
        f.SensorCheck()
        Assert.Equal(100 + 0.112, VP.CP.X, 3)
        Assert.Equal(100 / 0.99, VP.Width, 3)
    End Sub

    <Fact>
    Public Sub SetupDialogAppliesAndCancels()
        SPNConfig(1) = New SpaceNavigatorType With {.Axis = 3, .Speed = 20, .Reversed = False}
        Dim f As New frm3DConnexionSetup()
        f.Show()
        Assert.Equal(20, f.sldAxis1.Value)
        Assert.Equal(3, f.cboAxis1.SelectedIndex)

        f.sldAxis1.Value = 70 : f.cboAxis1.SelectedIndex = 0 : f.chkReversed1.Checked = True
        f.btnApply.PerformClick()
        Assert.Equal(70, SPNConfig(1).Speed)
        Assert.Equal(0, SPNConfig(1).Axis)
        Assert.True(SPNConfig(1).Reversed)

        ' Defaults only fill the controls; Cancel drops them
        f.btnDefaults.PerformClick()
        Assert.Equal(50, f.sldAxis1.Value)
        Assert.Equal(3, f.cboAxis1.SelectedIndex)
        f.btnCancel.PerformClick()
        Assert.True(f.IsDisposed)
        Assert.Equal(70, SPNConfig(1).Speed)
        Assert.Equal(0, SPNConfig(1).Axis)

        ' Ok keeps them
        f = New frm3DConnexionSetup()
        f.Show()
        f.btnDefaults.PerformClick()
        f.btnOk.PerformClick()
        Assert.Equal(50, SPNConfig(1).Speed)
        Assert.Equal(3, SPNConfig(1).Axis)
        Assert.Equal(5, SPNConfig(2).Axis)
    End Sub

End Class

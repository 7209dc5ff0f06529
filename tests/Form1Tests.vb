''' <summary>
''' Form1 as My.MyApplication makes it, reading the thermal zones that each test writes to a folder of
''' its own, at which THERMAL_ROOT points the System.Management stand-in.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so each test gets its own randomly
    ''' named zones folder and Window.
    ''' </summary>
    Private ReadOnly Zones As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Field initialisers run before the constructor body, so Window exists before THERMAL_ROOT is
    ''' set; each test reads through it only after writing zones or calling Show.
    ''' </summary>
    Private ReadOnly Window As New Thermometer()

    ' Form1 with the protected members that raise the events a user's mouse raises.
    Private Class Thermometer
        Inherits Form1

        Public Sub Mouse(button As MouseButtons, x As Integer, y As Integer, Optional clicks As Integer = 0)
            ' A count of 2 raises a double-click. Any other count raises a move with the given
            ' button held, which is how the drag test feeds positions in.
            If clicks = 2 Then OnMouseDoubleClick(New MouseEventArgs(button, clicks, x, y, 0)) Else OnMouseMove(New MouseEventArgs(button, clicks, x, y, 0))
        End Sub

        Public Sub ClickOn(name As String)
            ' InvokeOnClick raises Click on the named child control just as a real click would.
            InvokeOnClick(Controls(name), EventArgs.Empty)
        End Sub
    End Class

    ' My.MyApplication handing on an error, as it does for one that nothing caught.
    Private Class FailingApplication
        Inherits Global.ProcTemp.My.MyApplication

        Public Sub Fail(message As String)
            ' The True flag asks for the application to exit. The handler under test is expected
            ' to show the error's message in a message box.
            OnUnhandledException(New ApplicationServices.UnhandledExceptionEventArgs(True, New Exception(message)))
        End Sub
    End Class

    Public Sub New()
        Directory.CreateDirectory(Zones)
        ' The variable is process-wide, and the stub reads it on every Get. Zones written after
        ' Show are therefore picked up at the next reading.
        Environment.SetEnvironmentVariable("THERMAL_ROOT", Zones)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Window.Dispose()
        Directory.Delete(Zones, True)
    End Sub

    Private Sub WriteZone(name As String, milliCelsius As Integer)
        Directory.CreateDirectory(Path.Combine(Zones, name))
        ' The stub reads this as millidegrees Celsius. For example, 58600 gives Round(58.6 +
        ' 273.15) = 332 K.
        File.WriteAllText(Path.Combine(Zones, name, "temp"), milliCelsius.ToString())
    End Sub

    ' Lets Timer1 tick until the reading shows, for two seconds at the most.
    Private Sub WaitForReading(text As String)
        Dim timeout As Date = Now.AddSeconds(2)
        Do While Part("Label1").Text <> text AndAlso Now < timeout
            ' The test thread owns the window, so pumping messages here is what lets Timer1's Tick
            ' run. If the text never matches, the loop simply ends at the timeout and the
            ' following asserts report the failure.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Function Part(name As String) As Control
        Return Window.Controls(name)
    End Function

    <Fact>
    Public Sub Start_puts_the_window_at_the_top_right_with_caption_reading_and_close_button()
        Window.Show()

        Assert.Equal(New Size(70, 100), Window.Size)
        Assert.Equal(New Point(Screen.PrimaryScreen.WorkingArea.Width - 70, 0), Window.Location)
        Assert.Equal("CPU", Part("Label2").Text)
        ' Centres between 34 and 36 allow for rounding around 70 / 2 = 35.
        Assert.InRange(Part("Label2").Left + Part("Label2").Width / 2, 34.0, 36.0)
        Assert.Equal(5, Part("Label2").Top)
        Assert.InRange(Part("Label1").Left + Part("Label1").Width / 2, 34.0, 36.0)
        Assert.InRange(Part("Label1").Top + Part("Label1").Height / 2, 74.0, 76.0)
        Assert.Equal(New Point(70 - Part("Label3").Width, 0), Part("Label3").Location)
    End Sub

    <Fact>
    Public Sub A_second_start_opens_no_second_window()
        Dim program As String = GetType(Form1).Assembly.Location
        Using first As Process = Process.Start(program)
            ' Gives the first process time to start up before the second one tries to.
            Threading.Thread.Sleep(3000)
            Using second As Process = Process.Start(program)
                ' The second start must end on its own within ten seconds, while the first keeps
                ' running.
                Assert.True(second.WaitForExit(10000))
            End Using
            Assert.False(first.HasExited)
            first.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub Each_second_the_reading_shows_in_the_colour_of_its_band()
        Window.Show()

        ' The readings sit on either side of the band edges: 59° is green, 60° and 69° are orange,
        ' and 70° is crimson. For example, 59600 becomes 333 K and shows as 60°.
        For Each band In {(58600, "59°", Color.MediumSpringGreen), (59600, "60°", Color.DarkOrange),
                          (69000, "69°", Color.DarkOrange), (70000, "70°", Color.Crimson)}
            WriteZone("thermal_zone0", band.Item1)
            WaitForReading(band.Item2)

            Assert.Equal(band.Item2, Part("Label1").Text)
            Assert.Equal(band.Item3, Part("Label1").BackColor)
            Assert.Equal(band.Item3, Part("Label2").BackColor)
        Next

        ' A repaint, as when the window is uncovered, draws the thermometer again.
        Window.Refresh()
        Using shot As New Bitmap(1, 1)
            Using screenshot As Graphics = Graphics.FromImage(shot)
                ' Copies one screen pixel inside the drawn thermometer; after the last band it
                ' must be crimson.
                screenshot.CopyFromScreen(Window.PointToScreen(New Point(10, 75)), Point.Empty, shot.Size)
            End Using
            Assert.Equal(Color.Crimson.ToArgb(), shot.GetPixel(0, 0).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub Of_several_zones_the_last_one_is_shown()
        WriteZone("thermal_zone0", 75000)
        ' Ordinal sorting puts thermal_zone1 after thermal_zone0, so its 40° is the last object
        ' the stub returns.
        WriteZone("thermal_zone1", 40000)

        Window.Show()

        ' There is no wait, so the reading must already be in place once Show returns.
        Assert.Equal("40°", Part("Label1").Text)
    End Sub

    <Fact>
    Public Sub With_no_zones_nothing_is_drawn()
        Dim background As Color = Part("Label1").BackColor

        Window.Show()
        ' No label ever reads "never", so this waits the full two seconds and lets several ticks
        ' pass.
        WaitForReading("never")

        ' An empty folder makes the stub return no objects, so the label keeps its initial text
        ' and colour.
        Assert.Equal("0°", Part("Label1").Text)
        Assert.Equal(background, Part("Label1").BackColor)
    End Sub

    <Fact>
    Public Sub A_new_size_shows_the_reading_at_once()
        WriteZone("thermal_zone0", 40000)
        Window.Show()
        WriteZone("thermal_zone0", 65000)

        ' Resizing must refresh the reading without waiting for the timer.
        Window.Width = 80

        Assert.Equal("65°", Part("Label1").Text)
    End Sub

    <Fact>
    Public Sub Dragging_with_the_left_button_moves_the_window_by_the_offset()
        Window.Show()
        Dim start As Point = Window.Location

        Window.Mouse(MouseButtons.None, 10, 10)
        ' The first move sets the anchor at (10,10); moving to (25,17) with the left button held
        ' must shift the window by (15,7).
        Window.Mouse(MouseButtons.Left, 25, 17)

        Assert.Equal(start + New Size(15, 7), Window.Location)
    End Sub

    <Fact>
    Public Sub A_double_click_minimises_the_window()
        ' Not shown: under Mono with no window manager a shown window keeps reporting Normal.
        Window.Mouse(MouseButtons.Left, 5, 5, clicks:=2)

        Assert.Equal(FormWindowState.Minimized, Window.WindowState)
    End Sub

    <Fact>
    Public Sub A_click_on_the_close_button_closes_the_window()
        Window.Show()

        Window.ClickOn("Label3")

        ' Closing a modeless form disposes it.
        Assert.True(Window.IsDisposed)
    End Sub

    <Fact>
    Public Sub An_unhandled_error_is_reported_with_its_message()
        Dim shown As String = Nothing
        ' Reads and closes the message box (under Mono a form) while it waits for its OK.
        Using reader As New Timer With {.Interval = 100}
            AddHandler reader.Tick,
                Sub()
                    ' The message box is the most recently opened form. Its text is read from a
                    ' private field.
                    Dim box As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                    shown = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                    box.Close()
                End Sub
            reader.Start()

            ' Fail blocks until the box is closed. The timer's Tick runs inside the box's modal
            ' loop, which is what lets the box close.
            Call New FailingApplication().Fail("sensor unreadable")
        End Using

        Assert.StartsWith("ProcTemp encountered an unexpected error", shown)
        Assert.EndsWith("sensor unreadable", shown)
    End Sub
End Class

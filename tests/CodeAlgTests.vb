' The jobs, through Окно1 as the start builds it and joins its handlers.
Public Class CodeAlgTests

	''' <summary>
	''' Rebuilds the project and every control for each test, because the module fields are shared
	''' and the handlers read them.
	''' </summary>
	Sub New()
		RunProj = New Proekt
		SozdatObjekty()
	End Sub

	Function Obj(ByVal name As String) As Object
		Return RunProj.GetObjFromUniqName("Окно1." & name)
	End Function

	' Raises an event the way the control itself does, through its protected On... method.
	Sub Raise(ByVal control As Object, ByVal method As String, ByVal e As EventArgs)
		' OnClick, OnKeyPress and OnLinkClicked are protected, so reflection is the only way to
		' reach them. The control then raises its event to the handlers that SozdatObjekty joined.
		control.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {e})
	End Sub

	Sub Calculate(ByVal nap As Double, ByVal emk As Double, ByVal pick As String)
		Obj("ТекстНап").Text = CStr(nap)
		Obj("ТекстЕмк").Text = CStr(emk)
		' The string must equal one of the list's items, or the selection does not change.
		Obj("Список1").SelectedItem = pick
		Raise(Obj("КнопкаРассчитать"), "OnClick", EventArgs.Empty)
	End Sub

	<Fact>
	Sub StartBuildsOkno1AndClosingItEndsTheProgram()
		Dim shown As New List(Of Boolean)
		' Runs on the start thread each time the loop goes idle. The Visible guard makes it record
		' and close only once the window is up.
		Dim closeWhenIdle As EventHandler = Sub()
			If Окно10Окно10.Visible Then
				shown.AddRange({RunProj.isINITIALIZATED, _Полезные_объекты0_Полезные_объекты0.Visible})
				For Each name In {"ТекстНап", "ТекстЕмк", "ТекстЭнергия", "ТекстРасст", "Список1", "КнопкаРассчитать", "Надпись5", "Ссылка1"}
					shown.Add(Obj(name).Visible And Obj(name).Parent Is Окно10Окно10)
				Next
				Окно10Окно10.Close()
			End If
		End Sub
		' Application.Run blocks, so Main runs on its own thread. Main calls SozdatObjekty again,
		' which replaces the controls that the constructor built.
		Dim start As New Threading.Thread(Sub()
			AddHandler System.Windows.Forms.Application.Idle, closeWhenIdle
			Main()
		End Sub)
		start.Start()
		Assert.True(start.Join(30000), "Application.Run did not end")
		RemoveHandler System.Windows.Forms.Application.Idle, closeWhenIdle
		' The first two values are False because initialization has ended and Полезные объекты was
		' never shown. The eight True values are the controls, each visible on Окно1.
		Assert.Equal({False, False, True, True, True, True, True, True, True, True}, shown.ToArray())
		Assert.IsType(Of runM)(Obj("Память1"))
		Assert.True(Окно10Окно10.IsDisposed And RunProj.isCLOSING)
	End Sub

	<Fact>
	Sub EventsRaisedDuringTheStartAreIgnored()
		RunProj.isINITIALIZATED = True
		' With the flag set by hand, the click handler returns at once and energy stays empty.
		Calculate(12, 100, "1000")
		Assert.Equal("", Obj("ТекстЭнергия").Text)
	End Sub

	<Fact>
	Sub CalculateFillsEnergyRangeAndMode()
		Calculate(12, 100, "1000")
		Assert.Equal(1200, CDbl(Obj("ТекстЭнергия").Text))
		' 1200 / 22 = 54.545…, which compares equal to 54.5 at one decimal place.
		Assert.Equal(54.5, CDbl(Obj("ТекстРасст").Text), 1)
		Assert.Equal("Нормальный режим", Obj("Надпись5").Text)
		' 54.5 is at least 20, so the "128; 255; 0;" text is split into the three colour parts.
		Assert.Equal(Color.FromArgb(128, 255, 0), Obj("Надпись5").BackColor)
		' A field without a number, empty or a lone separator, leaves the results as they were.
		For Each field In {"ТекстНап", "ТекстЕмк"}
			Obj(field).Text = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
			Raise(Obj("КнопкаРассчитать"), "OnClick", EventArgs.Empty)
			Obj(field).Text = ""
			Raise(Obj("КнопкаРассчитать"), "OnClick", EventArgs.Empty)
			' The field is reset to a number before the other field is tried, so each click fails
			' on one bad field only. No click follows the reset, so the energy stays 1200.
			Obj(field).Text = "1"
		Next
		Assert.Equal(1200, CDbl(Obj("ТекстЭнергия").Text))
	End Sub

	<Theory>
	<InlineData(13, "Недостаточная ёмкость", 255, 0, 0)>
	<InlineData(15, "Кратковременный режим", 255, 255, 0)>
	<InlineData(20, "Нормальный режим", 128, 255, 0)>
	Sub RangeBandsSetTheMode(ByVal range As Double, ByVal mode As String, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
		' A capacity of 22 with 1000 selected divides by 22 again, so the range equals the
		' voltage. For example, 13 × 22 / 22 = 13 lands on the red boundary.
		Calculate(range, 22, "1000")
		Assert.Equal(range, CDbl(Obj("ТекстРасст").Text))
		Assert.Equal(mode, Obj("Надпись5").Text)
		' Compared as ARGB because Color.Red and FromArgb(255, 0, 0) are not equal as Color
		' values.
		Assert.Equal(Color.FromArgb(r, g, b).ToArgb(), Obj("Надпись5").BackColor.ToArgb())
	End Sub

	<Fact>
	Sub PickedPowerSetsTheConsumption()
		Calculate(48, 20, "500")
		Assert.Equal(14, CInt(Obj("Память1").Props.Value))
		' 48 × 20 = 960 and 960 / 14 ≈ 68.571, checked to six decimal places.
		Assert.Equal(960 / 14, CDbl(Obj("ТекстРасст").Text), 6)
		' Zavershit cleared the event when the click ended.
		Assert.Null(RunProj.Sobyt)
	End Sub

	<Fact>
	Sub FieldsKeepOnlyWhatMakesANumber()
		Dim sep = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator(0)
		Dim dropped = Function(c As Char) As Boolean
			Dim e As New KeyPressEventArgs(c)
			Raise(Obj("ТекстНап"), "OnKeyPress", e)
			Return e.Handled
		End Function
		Assert.False(dropped("7"c))
		Assert.False(dropped(ChrW(8)))
		' Allowed because the field holds no separator yet.
		Assert.False(dropped(sep))
		Assert.True(dropped("a"c))
		Obj("ТекстНап").Text = "4" & sep & "5"
		' Dropped now, because the field already holds a separator.
		Assert.True(dropped(sep))
	End Sub

	<Fact>
	Sub LinkOpensItsAddressWhereItIsAnInternetLink()
		Dim opened = IO.Path.GetTempFileName()
		IO.File.Delete(opened)
		Environment.SetEnvironmentVariable("XDG_OPEN_FILE", opened)
		' Putting the stubs folder first on PATH makes the "xdg-open" call find the stub. The test
		' expects the stub to write the address into the file named by XDG_OPEN_FILE.
		Environment.SetEnvironmentVariable("PATH", IO.Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory & "/../../../../stubs") & ":" & Environment.GetEnvironmentVariable("PATH"))
		Raise(Obj("Ссылка1"), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
		' Process.Start does not wait for the opener, so the test polls for up to 10 seconds.
		For i = 1 To 100
			If IO.File.Exists(opened) AndAlso IO.File.ReadAllText(opened) <> "" Then Exit For
			Threading.Thread.Sleep(100)
		Next
		Assert.Equal("https://example.org/", IO.File.ReadAllText(opened).Trim())

		IO.File.Delete(opened)
		' With «Нет», DaOrNet is False and nothing is started, so after a second's wait the file
		' must still be absent.
		Obj("Ссылка1").Props.InternetLink = "Нет"
		Raise(Obj("Ссылка1"), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
		Threading.Thread.Sleep(1000)
		Assert.False(IO.File.Exists(opened))
	End Sub

	<Fact>
	Sub ClosingRules()
		Dim poleznye = _Полезные_объекты0_Полезные_объекты0
		Окно10Окно10.Show()
		poleznye.Show()
		' ForbidClose «Да» refuses the close.
		Окно10Окно10.Props.ForbidClose = "Да"
		Окно10Окно10.Close()
		Assert.True(Окно10Окно10.Visible)
		' A window that is not the main one hides and cancels.
		poleznye.Close()
		' The close was cancelled, so the window is hidden but not disposed and can be shown
		' again.
		Assert.False(poleznye.Visible Or poleznye.IsDisposed)
		' The main window hides and ends the program, which closes the other windows.
		Окно10Окно10.Props.ForbidClose = "Нет"
		Окно10Окно10.Close()
		Assert.True(Окно10Окно10.IsDisposed And poleznye.IsDisposed And RunProj.isCLOSING)
	End Sub

End Class

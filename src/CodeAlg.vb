' The start: the rest of CodeAlg, whose event handlers stand in CodeAlg.Handlers.vb.
Partial Module CodeAlg

	''' <summary>
	''' Every handler reaches this through the module, and the tests replace it with a new Proekt
	''' before calling SozdatObjekty, so each run starts with an empty registry.
	''' </summary>
	Public RunProj As New Proekt

	Sub Main()
		SozdatObjekty()
		' Blocks until the message loop ends. SozdatObjekty must run first, or Окно10Окно10 would
		' still be Nothing here.
		System.Windows.Forms.Application.Run(Окно10Окно10)
	End Sub

	' Creates the windows and their objects, registers the objects under their unique names and
	' joins the handlers to their events. Events raised meanwhile are ignored.
	Public Sub SozdatObjekty()
		' Raised first because setting SelectedIndex below raises SelectedIndexChanged, and the
		' handlers skip their work while this is True.
		RunProj.isINITIALIZATED = True
		Окно10Окно10 = New runF With {.Text = "Окно1", .ClientSize = New Size(330, 240)}
		Окно10Окно10.Props.MainForm = "Да"
		AddHandler Окно10Окно10.FormClosing, AddressOf Окно10Окно10_FormClosingNado
		AddHandler Окно10Окно10.Disposed, AddressOf Окно10Окно10_DisposedEnd
		_Полезные_объекты0_Полезные_объекты0 = New runF With {.Text = "Полезные объекты"}
		_Полезные_объекты0_Полезные_объекты0.Props.MainForm = "Нет"
		AddHandler _Полезные_объекты0_Полезные_объекты0.FormClosing, AddressOf _Полезные_объекты0_Полезные_объекты0_FormClosingNado
		AddHandler _Полезные_объекты0_Полезные_объекты0.Disposed, AddressOf _Полезные_объекты0_Полезные_объекты0_DisposedEnd

		Dim podpisi = {"Напряжение, В", "Ёмкость, А·ч", "Энергия, Вт·ч", "Расстояние, км"}
		Dim polya = {"ТекстНап", "ТекстЕмк", "ТекстЭнергия", "ТекстРасст"}
		Dim klavishi As KeyPressEventHandler() = {AddressOf Окно10ТекстНап0_KeyPressNado, AddressOf Окно10ТекстЕмк0_KeyPressNado, AddressOf Окно10ТекстЭнергия0_KeyPressNado, AddressOf Окно10ТекстРасст0_KeyPressNado}
		' Each pass adds one row. For example, i = 3 puts the label Надпись4 at y 103 and the
		' field ТекстРасст at x 170, y 100. The klavishi array follows the same order as polya.
		For i = 0 To 3
			Dobavit(New runLb With {.Text = podpisi(i), .AutoSize = True}, "Надпись" & i + 1, 10, 13 + 30 * i)
			Dim pole As New runTB
			AddHandler pole.KeyPress, klavishi(i)
			Dobavit(pole, polya(i), 170, 10 + 30 * i)
		Next
		Окно10Список10 = New runC With {.DropDownStyle = ComboBoxStyle.DropDownList}
		Окно10Список10.Items.AddRange({"1000", "750", "500", "350", "250"})
		AddHandler Окно10Список10.SelectedIndexChanged, AddressOf Окно10Список10_Selectedindexchanged
		Окно10Список10.SelectedIndex = 0
		Dobavit(Окно10Список10, "Список1", 170, 130)
		Окно10КнопкаРассчитать0 = New runB With {.Text = "Рассчитать", .AutoSize = True}
		AddHandler Окно10КнопкаРассчитать0.Click, AddressOf Окно10КнопкаРассчитать0_Click
		Dobavit(Окно10КнопкаРассчитать0, "КнопкаРассчитать", 10, 128)
		Dobavit(New runLb With {.Size = New Size(310, 25), .TextAlign = ContentAlignment.MiddleCenter}, "Надпись5", 10, 170)
		Окно10Ссылка10 = New runLLb With {.Text = "https://example.org/", .AutoSize = True}
		Окно10Ссылка10.Props.InternetLink = "Да"
		AddHandler Окно10Ссылка10.LinkClicked, AddressOf Окно10Ссылка10_LinkClickedNado
		Dobavit(Окно10Ссылка10, "Ссылка1", 10, 210)
		' Added straight to Objs rather than through Dobavit, because runM is not a Control. Its
		' Value stays Nothing until a click picks a consumption.
		RunProj.Objs("Окно1.Память1") = New runM
		' Cleared last, so the handlers act only once every object is registered.
		RunProj.isINITIALIZATED = False
	End Sub

	' Places an object on Окно1 and registers it under its unique name.
	Sub Dobavit(ByVal obj As Control, ByVal name As String, ByVal x As Integer, ByVal y As Integer)
		' The registry key becomes "Окно1." & name, so Список1 is stored as Окно1.Список1, the key
		' the handlers look up. A repeated name replaces the earlier entry.
		obj.Name = name
		obj.Location = New Point(x, y)
		Окно10Окно10.Controls.Add(obj)
		RunProj.Objs("Окно1." & name) = obj
	End Sub

End Module

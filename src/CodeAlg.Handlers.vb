' Holds a small structure of parallel string and index arrays, and the event handlers of two
' forms: closing and disposal rules, a link opener, key filters for four text boxes, and a
' calculate button. The button handler reads the voltage and capacity texts by unique object name
' through RunProj and writes their product as energy. It then maps the selected list item to a
' divisor kept in a memory object, divides the energy by it and colours a status label by the
' result. The closing handlers share RunProj.isCLOSING, so once a main form sets it, any later
' close that is not forbidden exits the application instead of hiding the form.
Imports System.Math, System.Convert, System.Threading, Microsoft.VisualBasic

#Region " Классы "

''' <summary>
''' Each constructor fills a different subset of the three arrays, so splity or indexy stay Nothing
''' when the chosen overload does not set them.
''' </summary>
Public Structure MySplitStruct

	Public splity() As String
	Public texty() As String
	Public indexy() As Integer

	Public Sub New (ByVal splits() As String, ByVal texts() As String)

		splity = splits
		texty = texts
	End Sub

	'не пешите в вашем массиве строк splits первый элемент всегда пустая строка!!!
	Public Sub New (ByVal nennuzhnaya_peremennaya As Boolean, ByVal ParamArray texts() As String)
		' The Boolean argument is never read; it only tells this overload apart from the others,
		' and indexy is seeded with a single 0.
		texty = texts
		ReDim indexy (0)
		indexy(0) = 0
	End Sub

	Public Sub New (ByVal splits() As String, ByVal texts() As String, ByVal indexs() As Integer)

		splity = splits
		texty = texts
		indexy = indexs
	End Sub

	''' <summary>
	''' Wraps one text into one-element arrays, with indexy holding 0.
	''' </summary>
	Public Sub New (ByVal texts As String)
		ReDim splity (0)
		splity(0) = 0
		ReDim texty (0)
		texty (0) = texts
		ReDim indexy (0)
		indexy(0) = 0
	End Sub

End Structure

#End Region

Partial Module CodeAlg

	''' <summary>
	''' These are form and control references whose Props the handlers below read; the two runF
	''' fields are the windows.
	''' </summary>
	Public WithEvents Окно10Окно10 As runF
	Public WithEvents Окно10КнопкаРассчитать0 As runB
	Public WithEvents Окно10Список10 As runC
	Public WithEvents Окно10Ссылка10 As runLLb
	Public WithEvents _Полезные_объекты0_Полезные_объекты0 As runF

#Region " Окно 10 "

	''' <summary>
	''' Disposing a form marked as main flags the project as closing before exiting, so the closing
	''' handlers of other forms let the exit through.
	''' </summary>
	Sub Окно10Окно10_DisposedEnd(ByVal sender As Object, ByVal e As System.EventArgs)
		If DaOrNet(Окно10Окно10.Props.MainForm ) Then
			RunProj.isCLOSING = True
			Application.Exit()
		End If
	End Sub


	''' <summary>
	''' A forbidden close is always cancelled. Otherwise the main form, compared case-insensitively
	''' with the translated word for yes, or any form during shutdown, hides and exits the
	''' application. Other forms cancel the close and only hide, so they stay alive.
	''' </summary>
	Sub Окно10Окно10_FormClosingNado(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
		If DaOrNet(Окно10Окно10.Props.ForbidClose) Then
			e.Cancel = True
		Else
			If UCase(Окно10Окно10.Props.MainForm )= UCase(Trans("Да", False, False, False, False)) Or RunProj.isCLOSING Then
				Окно10Окно10.Hide()
				Application.Exit()
			Else
				e.Cancel = True
				Окно10Окно10.Hide()
			End If
		End If
	End Sub

    Sub Окно10КнопкаРассчитать0_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Events raised while the project is still initializing, and clicks while the voltage or
        ' capacity field holds no number, are ignored.
        If RunProj.isINITIALIZATED OrElse Not Double.TryParse(RunProj.GetObjFromUniqName("Окно1.ТекстНап").Props.Text, Nothing) _
        OrElse Not Double.TryParse(RunProj.GetObjFromUniqName("Окно1.ТекстЕмк").Props.Text, Nothing) Then
        Else
            Dim ee As New PropertysSobyt(Окно10КнопкаРассчитать0.MyObj, e, Nothing, "Клик")

            ' Energy is voltage times capacity, so 12 and 100 give 1200.
            RunProj.GetObjFromUniqName("Окно1.ТекстЭнергия").Props.Text = ToDouble(RunProj.GetObjFromUniqName("Окно1.ТекстНап").Props.Text) _
            * ToDouble(RunProj.GetObjFromUniqName("Окно1.ТекстЕмк").Props.Text)
            ' The selected item picks the divisor: 1000 gives 22, 750 gives 18, 500 gives 14, 350
            ' gives 12 and 250 gives 10. Any other item leaves Память1 at its previous value.
            If returnBoolean(UCase(RunProj.GetObjFromUniqName("Окно1.Список1").Props.Selecteditem) = UCase(1000)) Then
                RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value = 22
            End If
            If returnBoolean(UCase(RunProj.GetObjFromUniqName("Окно1.Список1").Props.Selecteditem) = UCase(750)) Then
                RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value = 18
            End If
            If returnBoolean(UCase(RunProj.GetObjFromUniqName("Окно1.Список1").Props.Selecteditem) = UCase(500)) Then
                RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value = 14
            End If
            If returnBoolean(UCase(RunProj.GetObjFromUniqName("Окно1.Список1").Props.Selecteditem) = UCase(350)) Then
                RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value = 12
            End If
            If returnBoolean(UCase(RunProj.GetObjFromUniqName("Окно1.Список1").Props.Selecteditem) = UCase(250)) Then
                RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value = 10
            End If
            ' The distance text is energy over the divisor, so 1200 with item 500 gives 1200 / 14,
            ' about 85.7.
            RunProj.GetObjFromUniqName("Окно1.ТекстРасст").Props.Text = ToDouble(RunProj.GetObjFromUniqName("Окно1.ТекстЭнергия").Props.Text) / ToDouble(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value)
            ' The three range checks run in order, and later ones overwrite earlier ones. Up to 13
            ' gives the red warning and above 13 gives yellow. From 20 up, the third check
            ' replaces the yellow text and colour, so 85.7 ends as normal mode.
            If returnBoolean(ToDouble(RunProj.GetObjFromUniqName("Окно1.ТекстРасст").Props.Text) <= 13) Then
                RunProj.GetObjFromUniqName("Окно1.Надпись5").Props.Text = "Недостаточная ёмкость"
                RunProj.GetObjFromUniqName("Окно1.Надпись5").Props.Backcolor = "красный"
            End If
            If returnBoolean(ToDouble(RunProj.GetObjFromUniqName("Окно1.ТекстРасст").Props.Text) > 13) Then
                RunProj.GetObjFromUniqName("Окно1.Надпись5").Props.Backcolor = "желтый"
                RunProj.GetObjFromUniqName("Окно1.Надпись5").Props.Text = "Кратковременный режим"
            End If
            If returnBoolean(ToDouble(RunProj.GetObjFromUniqName("Окно1.ТекстРасст").Props.Text) >= 20) Then
                RunProj.GetObjFromUniqName("Окно1.Надпись5").Props.Backcolor = "128; 255; 0;"
                RunProj.GetObjFromUniqName("Окно1.Надпись5").Props.Text = "Нормальный режим"
            End If

            ' Completes the event object built at the start of the handler, after all fields are
            ' written.
            ee.Zavershit()

        End If
    End Sub


    Sub Окно10Список10_Selectedindexchanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If RunProj.isINITIALIZATED Then
        Else

            ' The event object is only created and completed here; no other work happens on a
            ' selection change.
            Dim ee As New PropertysSobyt(Окно10Список10.MyObj, e, Nothing, "Изменение выбранной записи")
            ee.Zavershit()

        End If
    End Sub


    Sub Окно10Ссылка10_LinkClickedNado(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' The link opens only when the InternetLink property reads as yes through DaOrNet.
        If DaOrNet(Окно10Ссылка10.Props.InternetLink ) Then
            Окно10Ссылка10.Props.GoInternetLink(Nothing)
        End If
    End Sub


    Sub Окно10ТекстНап0_KeyPressNado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' A True result from TextBoxAllow marks the key handled, which in Windows Forms keeps the
        ' character out of the box. The three handlers below follow the same rule.
        e.Handled = TextBoxAllow(sender, e)
    End Sub


    Sub Окно10ТекстЕмк0_KeyPressNado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = TextBoxAllow(sender, e)
    End Sub


    Sub Окно10ТекстРасст0_KeyPressNado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = TextBoxAllow(sender, e)
    End Sub


    Sub Окно10ТекстЭнергия0_KeyPressNado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = TextBoxAllow(sender, e)
    End Sub

#End Region

#Region " Полезные объекты 0 "

	''' <summary>
	''' Applies the same disposal rule as the first window, here for the second form.
	''' </summary>
	Sub _Полезные_объекты0_Полезные_объекты0_DisposedEnd(ByVal sender As Object, ByVal e As System.EventArgs)
		If DaOrNet(_Полезные_объекты0_Полезные_объекты0.Props.MainForm ) Then
			RunProj.isCLOSING = True
			Application.Exit()
		End If
	End Sub


	''' <summary>
	''' Applies the same closing rules as the first window, with the shared isCLOSING flag deciding
	''' between exiting the application and hiding the form.
	''' </summary>
	Sub _Полезные_объекты0_Полезные_объекты0_FormClosingNado(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
		If DaOrNet(_Полезные_объекты0_Полезные_объекты0.Props.ForbidClose) Then
			e.Cancel = True
		Else
			If UCase(_Полезные_объекты0_Полезные_объекты0.Props.MainForm )= UCase(Trans("Да", False, False, False, False)) Or RunProj.isCLOSING Then
				_Полезные_объекты0_Полезные_объекты0.Hide()
				Application.Exit()
			Else
				e.Cancel = True
				_Полезные_объекты0_Полезные_объекты0.Hide()
			End If
		End If
	End Sub

#End Region

End Module

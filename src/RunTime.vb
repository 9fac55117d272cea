' Run-time classes that the generated code of CodeAlg builds on: the project, its objects and
' their properties.

' The running project: its state, and its objects under their unique names ("Окно1.ТекстНап").
Public Class Proekt
	Public isINITIALIZATED, isCLOSING As Boolean
	' The event being handled, from its PropertysSobyt until its Zavershit.
	Public Sobyt As PropertysSobyt
	Public Objs As New Dictionary(Of String, Object)

	Public Function GetObjFromUniqName(ByVal name As String) As Object
		Return Objs(name)
	End Function
End Class

Public Class PropertysSobyt
	Public Obj As Object, Args As EventArgs, Name As String

	Public Sub New(ByVal obj As Object, ByVal e As EventArgs, ByVal param As Object, ByVal name As String)
		Me.Obj = obj
		Args = e
		Me.Name = name
		RunProj.Sobyt = Me
	End Sub

	Public Sub Zavershit()
		RunProj.Sobyt = Nothing
	End Sub
End Class

' The properties of an object, as the generated code reads and writes them.
Public Class Propertys
	Private Obj As Control
	' «Да» or «Нет».
	Public MainForm, ForbidClose, InternetLink As String
	Public Value As Object

	Public Sub New(ByVal obj As Control)
		Me.Obj = obj
	End Sub

	Public Property Text As String
		Get
			Return Obj.Text
		End Get
		Set(ByVal text As String)
			Obj.Text = text
		End Set
	End Property

	Public ReadOnly Property Selecteditem As Object
		Get
			Return CType(Obj, ComboBox).SelectedItem
		End Get
	End Property

	' A colour name, or "R; G; B;".
	Public WriteOnly Property Backcolor As String
		Set(ByVal colour As String)
			Select Case colour
				Case "красный"
					Obj.BackColor = Color.Red
				Case "желтый"
					Obj.BackColor = Color.Yellow
				Case Else
					Dim rgb = Split(colour, ";")
					Obj.BackColor = Color.FromArgb(rgb(0), rgb(1), rgb(2))
			End Select
		End Set
	End Property

	' Opens the address, or the link's own when given Nothing, in the desktop's browser. Mono's
	' Process.Start of a bare address fails, so the desktop's opener is called by name.
	Public Sub GoInternetLink(ByVal address As String)
		Process.Start("xdg-open", If(address, Obj.Text))
	End Sub
End Class

' The objects that the windows hold, each with its properties.
Public Class runF
	Inherits Form
	Public Props As New Propertys(Me)
End Class

Public Class runB
	Inherits Button
	Public Props As New Propertys(Me)
End Class

Public Class runC
	Inherits ComboBox
	Public Props As New Propertys(Me)
End Class

Public Class runLLb
	Inherits LinkLabel
	Public Props As New Propertys(Me)
End Class

Public Class runTB
	Inherits TextBox
	Public Props As New Propertys(Me)
End Class

Public Class runLb
	Inherits Label
	Public Props As New Propertys(Me)
End Class

' A non-visual object that keeps a value, such as Память1.
Public Class runM
	Public Props As New Propertys(Nothing)
End Class

' Mono's Application.Exit raises FormClosing again on a window whose FormClosing handler called
' it, without end; .NET Framework's returns at once when called while exiting, and so does this.
Friend Class Application
	Private Shared exiting As Boolean

	Public Shared Sub [Exit]()
		If exiting Then Return
		exiting = True
		Try
			System.Windows.Forms.Application.Exit()
		Finally
			exiting = False
		End Try
	End Sub
End Class

Public Module Funkcii
	' The object whose event a handler handles: the control itself.
	<Runtime.CompilerServices.Extension>
	Public Function MyObj(ByVal control As Control) As Control
		Return control
	End Function

	' «Да» gives True, anything else False.
	Public Function DaOrNet(ByVal daNet As String) As Boolean
		Return UCase(daNet) = UCase(Trans("Да", False, False, False, False))
	End Function

	' The program has one language, so a word stays as it is.
	Public Function Trans(ByVal word As String, ByVal flag1 As Boolean, ByVal flag2 As Boolean, ByVal flag3 As Boolean, ByVal flag4 As Boolean) As String
		Return word
	End Function

	Public Function returnBoolean(ByVal x As Object) As Boolean
		Return CBool(x)
	End Function

	' True, which drops the typed character, for anything but a digit, a control key such as
	' Backspace, and the decimal separator where the field holds none yet.
	Public Function TextBoxAllow(ByVal sender As Object, ByVal e As KeyPressEventArgs) As Boolean
		Dim sep = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
		Return Not (e.KeyChar Like "#" Or Char.IsControl(e.KeyChar) Or (e.KeyChar = sep And Not sender.Text.Contains(sep)))
	End Function
End Module

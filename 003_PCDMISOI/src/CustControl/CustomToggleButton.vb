Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace CustControl

	''' <summary>
	''' A check box drawn as a pill-shaped switch; every colour or style setter calls Invalidate, so
	''' each change is repainted at once.
	''' </summary>
	Public Class CustomToggleButton
		Inherits CheckBox

		Private offBackColorField As Color = Color.FromArgb(44, 109, 124)
		Private offToggleColorField As Color = Color.White
		Private on_BackColorField As Color = Color.FromArgb(0, 151, 186)
		Private on_ToggleColorField As Color = Color.White
		Private solidStyleField As Boolean = True

		Private _ToolTip As ToolTip

		<Category("Code Advance")>
		Public Property [OnBackColor]() As Color
			Get
				Return on_BackColorField
			End Get

			Set
				on_BackColorField = Value
				Invalidate()
			End Set
		End Property

		Public Property [OnToggleColor]() As Color
			Get
				Return on_ToggleColorField
			End Get

			Set
				on_ToggleColorField = Value
				Invalidate()
			End Set
		End Property

		Public Property OffBackColor() As Color
			Get
				Return offBackColorField
			End Get

			Set
				offBackColorField = Value
				Invalidate()
			End Set
		End Property

		Public Property OffToggleColor() As Color
			Get
				Return offToggleColorField
			End Get

			Set
				offToggleColorField = Value
				Invalidate()
			End Set
		End Property

		''' <summary>
		''' Assignments are discarded, so the control's text never changes.
		''' </summary>
		<DefaultValue(True)>
		Public Overrides Property Text As String
			Get
				Return MyBase.Text
			End Get
			Set(value As String)
			End Set
		End Property

		<DefaultValue(True)>
		Public Property SolidStyle() As Boolean
			Get
				Return solidStyleField
			End Get

			Set
				solidStyleField = Value
				Invalidate()
			End Set
		End Property

#Region "Constructor"
		Public Sub New()
			' Keeps the switch at least 36 by 18 pixels so the arcs and the knob have room.
			Me.MinimumSize = New Size(36, 18)
		End Sub

		Private Function GetFigurePath() As GraphicsPath
			' Two arcs of diameter Height - 1 are joined by CloseFigure into a pill; at Height 18
			' the left arc spans 0 to 17 and the right arc starts at Width - 19.
			Dim arcSize As Integer = Height - 1
			Dim leftArc As Rectangle = New Rectangle(0, 0, arcSize, arcSize)
			Dim rightArc As Rectangle = New Rectangle(Width - arcSize - 2, 0, arcSize, arcSize)
			Dim path As GraphicsPath = New GraphicsPath()

			path.StartFigure()
			path.AddArc(leftArc, 90, 180)
			path.AddArc(rightArc, 270, 180)
			path.CloseFigure()
			Return path
		End Function
#End Region

		<DebuggerStepThrough>
		Protected Overrides Sub OnPaint(ByVal pEvent As PaintEventArgs)
			Dim flag As Boolean = True
			' Knob diameter, leaving a 2 pixel inset; at Height 18 it is 13.
			Dim num As Integer = Height - 5
			pEvent.Graphics.SmoothingMode = SmoothingMode.AntiAlias
			' The base paint is not called, so clearing to BackColor replaces the standard check
			' box drawing.
			pEvent.Graphics.Clear(BackColor)
			Dim onBackColorValue As Color = OnBackColor
			Dim on_BackColor As Color = on_BackColorField
			Dim on_ToggleColor As Color = on_ToggleColorField
			Dim offBackColorValue As Color = OffBackColor
			Dim off_BackColor As Color = offBackColorField
			Dim offToggleColor As Color = offToggleColorField
			Dim disableColor As Color = Color.FromArgb(64, 64, 64)

			' A disabled switch draws its outline and its knob in dark grey.
			If (Not Enabled) Then
				onBackColorValue = disableColor
				on_ToggleColor = disableColor
				offBackColorValue = disableColor
				offToggleColor = disableColor
			End If

			' Compares Checked with True, so this acts as an If on the checked state.
			Select Case [Checked]
				Case flag

					If (solidStyleField) Then
						Using figureBrush As New SolidBrush(on_BackColor), figurePath As GraphicsPath = GetFigurePath()
							pEvent.Graphics.FillPath(figureBrush, figurePath)
						End Using
					Else
						Using figurePen As New Pen(onBackColorValue, 2), figurePath As GraphicsPath = GetFigurePath()
							pEvent.Graphics.DrawPath(figurePen, figurePath)
						End Using
					End If

					' The checked knob sits at the right end; with Width 36 and Height 18 it
					' starts at 19 and ends at 32.
					Using knobBrush As New SolidBrush(on_ToggleColor)
						pEvent.Graphics.FillEllipse(knobBrush, New Rectangle(Width - Height + 1, 2, num, num))
					End Using
				Case Else

					If (solidStyleField) Then
						Using figureBrush As New SolidBrush(off_BackColor), figurePath As GraphicsPath = GetFigurePath()
							pEvent.Graphics.FillPath(figureBrush, figurePath)
						End Using
					Else
						Using figurePen As New Pen(offBackColorValue, 2), figurePath As GraphicsPath = GetFigurePath()
							pEvent.Graphics.DrawPath(figurePen, figurePath)
						End Using
					End If

					' The unchecked knob sits 2 pixels in from the left edge.
					Using knobBrush As New SolidBrush(offToggleColor)
						pEvent.Graphics.FillEllipse(knobBrush, New Rectangle(2, 2, num, num))
					End Using
			End Select
		End Sub
	End Class
End Namespace

' Keeps one form's window bounds and window state in a settings file shared by many forms, keyed
' by form name. Assigning ParentForm hooks that form's Load and FormClosed events. On load, the
' stored record is read and, if found, applied to the form. On close, the current layout is
' captured and written back. The move and resize overrides update the cached rectangle only while
' the form is Normal, so maximized or minimized geometry does not replace the last normal bounds.
Imports System.IO
Imports ClassLibrary
Imports ClassLibrary.mdlCommon

Partial Public Class clsFormSettings

	Inherits clsSettings

	''' <summary>
	''' ApplySettings sets this so that the next OnMove call returns at once, without recording a
	''' location, and clears the flag.
	''' </summary>
	Private m_bFromCode As Boolean

	''' <summary>
	''' Positions inside a stored record, in the order WriteSettings adds them.
	''' </summary>
	Public Const cFORMNAME As Integer = 0
	Public Const cUSERNAME As Integer = 1
	Public Const cLTWH As Integer = 2
	Public Const cWS As Integer = 3

	Private m_sFormName As String

	Private m_LTWH As Rectangle
	Private m_WS As System.Windows.Forms.FormWindowState

	''' <summary>
	''' While True, ReadSettings loads the stored bounds. Assigning LTWH with a non-empty size makes
	''' it False, so those bounds are kept: for example, New Rectangle(10, 10, 800, 600) means only
	''' the window state comes from the file. The Size, Width and Height setters leave it unchanged.
	''' </summary>
	Private m_bSizeIsEmpty As Boolean = True

	Property FormName() As String
		Get
			FormName = m_sFormName
		End Get
		Set(value As String)
			m_sFormName = value
		End Set
	End Property

	Property LTWH() As Rectangle
		Get
			LTWH = m_LTWH
		End Get
		Set(value As Rectangle)
			m_LTWH = value
			m_bSizeIsEmpty = value.Size.IsEmpty
		End Set
	End Property

	Property Location() As Point
		Get
			Location = New Point(m_LTWH.X, m_LTWH.Y)
		End Get
		Set(value As Point)
			m_LTWH.Location = value
		End Set
	End Property

	Property Size() As Size
		Get
			Size = New Size(m_LTWH.Width, m_LTWH.Height)
		End Get
		Set(value As Size)
			m_LTWH.Size = value
		End Set
	End Property

	Property Left() As Integer
		Get
			Left = m_LTWH.X
		End Get
		Set(value As Integer)
			m_LTWH.X = value
		End Set
	End Property

	Property Top() As Integer
		Get
			Top = m_LTWH.Y
		End Get
		Set(value As Integer)
			m_LTWH.Y = value
		End Set
	End Property

	Property Width() As Integer
		Get
			Width = m_LTWH.Width
		End Get
		Set(value As Integer)
			m_LTWH.Width = value
		End Set
	End Property

	Property Height() As Integer
		Get
			Height = m_LTWH.Height
		End Get
		Set(value As Integer)
			m_LTWH.Height = value
		End Set
	End Property

	Property WindowState() As System.Windows.Forms.FormWindowState
		Get
			WindowState = m_WS
		End Get
		Set(value As System.Windows.Forms.FormWindowState)
			m_WS = value
		End Set
	End Property

	''' <summary>
	''' Because the field is WithEvents, assigning it attaches the handlers below to that form, so
	''' it must be set before the form loads.
	''' </summary>
	Private WithEvents m_frmParent As System.Windows.Forms.Form

	Public Shadows Property ParentForm() As System.Windows.Forms.Form
		Get
			Return MyBase.ParentForm
		End Get
		Set(value As System.Windows.Forms.Form)
			MyBase.ParentForm = value
			m_frmParent = value
		End Set
	End Property

	''' <summary>
	''' The saved layout is put on the form as it loads and written back when it closes.
	''' </summary>
	Private Sub m_frmParent_Load(sender As Object, e As EventArgs) Handles m_frmParent.Load
		Try
			If ReadSettings() Then ApplySettings()
		Catch ex As Exception
			Call ErrorLog(ex)
		End Try
	End Sub

	Private Sub m_frmParent_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles m_frmParent.FormClosed
		WriteSettings()
	End Sub

	''' <summary>
	''' Takes the state, and the bounds while the state is Normal; a minimized form keeps the last
	''' state.
	''' </summary>
	Public Overrides Sub GetSettingsFromUI()
		MyBase.GetSettingsFromUI()
		Try
			' A maximized form updates the state but keeps the earlier bounds.
			If ParentForm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then m_WS = ParentForm.WindowState
			If ParentForm.WindowState = System.Windows.Forms.FormWindowState.Normal Then
				m_LTWH = New Rectangle(ParentForm.Location, ParentForm.Size)
			End If
		Catch ex As Exception
			Call ErrorLog(ex)
		End Try
	End Sub

	Public Overrides Sub OnResize(sender As Object, e As EventArgs)
		Try
			MyBase.OnResize(sender, e)
			' Only Normal sizes are cached, so maximizing leaves the stored size alone.
			If ParentForm.WindowState = System.Windows.Forms.FormWindowState.Normal Then
				Size = ParentForm.Size
			End If
		Catch ex As Exception
			Call ErrorLog(ex)
		End Try
	End Sub

	Public Overrides Sub OnMove(sender As Object, e As EventArgs)
		Try
			' Skips the move raised when ApplySettings positions the form from code.
			If m_bFromCode Then
				m_bFromCode = False
				Exit Sub
			End If
			MyBase.OnMove(sender, e)
			If ParentForm.WindowState = System.Windows.Forms.FormWindowState.Normal Then
				Location = ParentForm.Location
			End If
		Catch ex As Exception
			Call ErrorLog(ex)
		End Try
	End Sub

	Public Overrides Sub OnPaint(sender As Object, e As PaintEventArgs)
		Try
		Catch ex As Exception
			Call ErrorLog(ex)
		End Try
	End Sub

	''' <summary>
	''' Returns True only when the file holds a record for FormName. A missing file, a missing
	''' record or a Nothing FormName sets HasData to False and returns False. An exception is logged
	''' and returns False without touching HasData.
	''' </summary>
	Public Overrides Function ReadSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
		MyBase.ReadSettings(sSettingsFileName)
		Try
			Dim sFileName As String = sSettingsFileName
			If sFileName = "" Then
				sFileName = GetSettingsFileName()
			End If
			If File.Exists(sFileName) Then
				Dim arrRec As ArrayList = ReadBinaryFile(sFileName)
				If arrRec IsNot Nothing Then
					Dim hFile As Hashtable = arrRec(0)
					If m_sFormName IsNot Nothing AndAlso hFile.Contains(m_sFormName) Then
						Dim arrFormSettings As ArrayList = hFile(m_sFormName)
						m_bFromCode = True
						If m_bSizeIsEmpty Then
							m_LTWH = arrFormSettings(cLTWH)
						End If
						m_WS = CInt(arrFormSettings(cWS))
						MyBase.HasData = True
						m_bFromCode = False
						Return True
					End If
				End If
			End If
			MyBase.HasData = False
		Catch ex As Exception
			Call ErrorLog(ex)
		End Try
	End Function

	Public Overrides Function WriteSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
		MyBase.WriteSettings(sSettingsFileName)
		Try
			Dim arrRec As New ArrayList
			' Reads the live form first so the record reflects the layout at closing time.
			GetSettingsFromUI()
			Dim arrRowSettings As New ArrayList
			arrRowSettings.Add(m_sFormName)
			arrRowSettings.Add(UserId)
			arrRowSettings.Add(m_LTWH)
			arrRowSettings.Add(m_WS)
			' Get settings file name
			Dim sFileName As String = sSettingsFileName
			If sFileName = "" Then
				sFileName = GetSettingsFileName()
			End If
			If File.Exists(sFileName) Then  ' File exist
				arrRec = ReadBinaryFile(sFileName) ' Read records
				If arrRec IsNot Nothing Then
					Dim hFile As Hashtable = arrRec(0)
					' Only this form's entry is replaced or added; other forms' records are
					' written back unchanged.
					If hFile.Contains(m_sFormName) Then  ' Replace record
						hFile(m_sFormName) = arrRowSettings
					Else		' Add record
						hFile.Add(m_sFormName, arrRowSettings)
					End If
					arrRec(0) = hFile
				Else
					arrRec = New ArrayList
					Dim hSettings As New Hashtable
					hSettings.Add(m_sFormName, arrRowSettings)
					arrRec.Add(hSettings)
				End If
			Else   ' File not found
				' Takes the folder part, so C:\App\Settings.dat gives C:\App. A name with no
				' backslash makes Substring throw; this is logged and nothing is written.
				Dim sPath As String = sFileName.Substring(0, sFileName.LastIndexOf("\"))
				If Directory.Exists(sPath) = False Then
					Directory.CreateDirectory(sPath)
				End If
				Dim hSettings As New Hashtable
				hSettings.Add(m_sFormName, arrRowSettings)
				arrRec.Add(hSettings)
			End If
			' Write records to file
			Dim objFile As New clsFileIO
			objFile.Serialize2File(arrRec, sFileName)
		Catch ex As Exception
			Call ErrorLog(ex)
		End Try
	End Function

	''' <summary>
	''' Returns True only when a record for FormName existed and the table without it was saved.
	''' </summary>
	Public Overrides Function RemoveSettings(Optional ByVal sSettingsFileName As String = "") As Boolean
		MyBase.RemoveSettings(sSettingsFileName)
		Try
			' Get settings file name
			Dim sFileName As String = sSettingsFileName
			If sFileName = "" Then
				sFileName = GetSettingsFileName()
			End If
			If File.Exists(sFileName) Then
				Dim arrRec As ArrayList = ReadBinaryFile(sFileName)
				If arrRec IsNot Nothing Then
					Dim hFile As Hashtable = arrRec(0)
					If hFile.Contains(m_sFormName) Then
						hFile.Remove(m_sFormName)
						Dim objFile As New clsFileIO
						objFile.Serialize2File(arrRec, sFileName)
						RemoveSettings = True
						Exit Function
					End If
				End If
			End If
		Catch ex As Exception
			Call ErrorLog(ex)
		End Try
	End Function

	Public Overrides Sub ApplySettings()
        MyBase.ApplySettings()
		Try
			m_bFromCode = True
			' The state is set first, and the stored bounds are pushed only if the form ends up
			' Normal; a maximized or minimized form does not receive them.
			ParentForm.WindowState = m_WS
			If ParentForm.WindowState = System.Windows.Forms.FormWindowState.Normal Then
				ParentForm.Location = New Point(m_LTWH.X, m_LTWH.Y)
				ParentForm.Size = New Size(m_LTWH.Width, m_LTWH.Height)
			End If
		Catch ex As Exception
			Call ErrorLog(ex)
		End Try
	End Sub

End Class

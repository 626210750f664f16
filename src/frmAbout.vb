''' <summary>
''' Shows the About dialog, filled from three properties that the caller sets before the form loads,
''' because the Load handler reads them only once. The version label uses the executing assembly's
''' version, and the icon and user name are optional.
''' </summary>
Public Class frmAbout
    Private m_strProgramName As String
    Private m_stmIcon As System.IO.Stream
    Private m_strUserName As String

    Property ProgramName() As String
        Get
            ProgramName = m_strProgramName
        End Get
        Set(ByVal Value As String)
            m_strProgramName = Value
        End Set
    End Property

    Property IconStream() As System.IO.Stream
        Get
            IconStream = m_stmIcon
        End Get
        Set(ByVal Value As System.IO.Stream)
            m_stmIcon = Value
        End Set
    End Property

    Property UserName() As String
        Get
            UserName = m_strUserName
        End Get
        Set(ByVal Value As String)
            m_strUserName = Value
        End Set
    End Property

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim obVersion As System.Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version

        Me.Text = "About " & m_strProgramName
        lblName.Text = m_strProgramName
        lblVersion.Text = "Version " & obVersion.Major & "." & obVersion.Minor & "." & obVersion.Build
        If Not IsNothing(m_stmIcon) Then
            ' The Icon constructor reads from the stream's current position and picks the image
            ' closest to 48 by 48 pixels.
            picIcon.Image = New Icon(m_stmIcon, 48, 48).ToBitmap()
        End If
        ' In VB a Nothing string compares equal to "", so with no user name set the label keeps
        ' its designer text.
        If m_strUserName <> "" Then
            lblUser.Text = m_strUserName
        End If
    End Sub
End Class

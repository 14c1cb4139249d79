Partial Friend Class Form1
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "

    Private Shared m_vb6FormDefInstance As Form1
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its COM-based features, such as dialogs
    ''' and the clipboard.
    ''' </summary>
    <System.STAThread()> Public Shared Sub Main()
        ' The first access to My.Forms.Form1 creates the form. Run returns when that form closes,
        ' which ends the application.
        ' A job that fails in a handler without an error trap shows its message, as the others do.
        AddHandler System.Windows.Forms.Application.ThreadException, Sub(sender, e) MsgBox(e.Exception.Message, MsgBoxStyle.Exclamation, "Error")
        System.Windows.Forms.Application.Run(My.Forms.Form1)
    End Sub

    Public Sub New()
        MyBase.New()
        ' Once a default instance exists, later Form1 instances never replace it.
        If m_vb6FormDefInstance Is Nothing Then
            ' While this flag is set, the instance under construction is taken as the default
            ' without checking the entry point.
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' The first Form1 built becomes the shared default, but only when this
                    ' executable was started through the Main below; GetType() gives the runtime
                    ' type, so a derived form never matches. If EntryPoint is Nothing (the
                    ' assembly is loaded without an entry point), the property access throws and
                    ' the empty Catch leaves no default set.
                    If System.Reflection.Assembly.GetExecutingAssembly().EntryPoint.DeclaringType Is Me.GetType() Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Designer components are released only on an explicit Dispose, not from the finalizer. The
    ''' base class is always called, so the window handle is freed either way.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents Command74 As System.Windows.Forms.Button
    Public WithEvents Command68 As System.Windows.Forms.Button
    Public WithEvents Command67 As System.Windows.Forms.Button
    Public WithEvents Command75 As System.Windows.Forms.Button
    Public WithEvents Command60 As System.Windows.Forms.Button
    Public WithEvents Command59 As System.Windows.Forms.Button
    Public WithEvents Command58 As System.Windows.Forms.Button
    Public WithEvents Command57 As System.Windows.Forms.Button
    Public WithEvents Command56 As System.Windows.Forms.Button
    Public WithEvents Command55 As System.Windows.Forms.Button
    Public WithEvents Command54 As System.Windows.Forms.Button
    Public WithEvents Command53 As System.Windows.Forms.Button
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Command48 As System.Windows.Forms.Button
    Public WithEvents Command50 As System.Windows.Forms.Button
    Public WithEvents Command51 As System.Windows.Forms.Button
    Public WithEvents Command24 As System.Windows.Forms.Button
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Command52 As System.Windows.Forms.Button
    Public WithEvents Command73 As System.Windows.Forms.Button
    Public WithEvents Command72 As System.Windows.Forms.Button
    Public WithEvents Command71 As System.Windows.Forms.Button
    Public WithEvents Command70 As System.Windows.Forms.Button
    Public WithEvents Command69 As System.Windows.Forms.Button
    Public WithEvents Command64 As System.Windows.Forms.Button
    Public WithEvents Command62 As System.Windows.Forms.Button
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command32 As System.Windows.Forms.Button
    Public WithEvents Command66 As System.Windows.Forms.Button
    Public WithEvents Command65 As System.Windows.Forms.Button
    Public WithEvents Command63 As System.Windows.Forms.Button
    Public WithEvents Command61 As System.Windows.Forms.Button
    Public WithEvents Command47 As System.Windows.Forms.Button
    Public WithEvents Command46 As System.Windows.Forms.Button
    Public WithEvents Command45 As System.Windows.Forms.Button
    Public WithEvents Command44 As System.Windows.Forms.Button
    Public WithEvents Command43 As System.Windows.Forms.Button
    Public WithEvents Command42 As System.Windows.Forms.Button
    Friend WithEvents Command41 As System.Windows.Forms.Button
    Friend WithEvents Command40 As System.Windows.Forms.Button
    Friend WithEvents Command39 As System.Windows.Forms.Button
    Friend WithEvents Command38 As System.Windows.Forms.Button
    Friend WithEvents Command37 As System.Windows.Forms.Button
    Friend WithEvents Command36 As System.Windows.Forms.Button
    Friend WithEvents Command35 As System.Windows.Forms.Button
    Friend WithEvents Command34 As System.Windows.Forms.Button
    Friend WithEvents Command33 As System.Windows.Forms.Button
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents Command31 As System.Windows.Forms.Button
    Friend WithEvents Command30 As System.Windows.Forms.Button
    Friend WithEvents Command29 As System.Windows.Forms.Button
    Friend WithEvents Command27 As System.Windows.Forms.Button
    Friend WithEvents Command26 As System.Windows.Forms.Button
    Friend WithEvents Command28 As System.Windows.Forms.Button
    Friend WithEvents Command25 As System.Windows.Forms.Button
    Friend WithEvents Command23 As System.Windows.Forms.Button
    Friend WithEvents Command22 As System.Windows.Forms.Button
    Friend WithEvents Command21 As System.Windows.Forms.Button
    Friend WithEvents Command20 As System.Windows.Forms.Button
    Friend WithEvents Command19 As System.Windows.Forms.Button
    Friend WithEvents Command18 As System.Windows.Forms.Button
    Friend WithEvents Command17 As System.Windows.Forms.Button
    Friend WithEvents Command16 As System.Windows.Forms.Button
    Friend WithEvents Command15 As System.Windows.Forms.Button
    Friend WithEvents Command14 As System.Windows.Forms.Button
    Friend WithEvents Command12 As System.Windows.Forms.Button
    Friend WithEvents Command11 As System.Windows.Forms.Button
    Friend WithEvents Command10 As System.Windows.Forms.Button
    Friend WithEvents Command9 As System.Windows.Forms.Button
    Friend WithEvents Command8 As System.Windows.Forms.Button
    Friend WithEvents Command7 As System.Windows.Forms.Button
    Friend WithEvents Command6 As System.Windows.Forms.Button
    Friend WithEvents Command5 As System.Windows.Forms.Button
    Friend WithEvents Command4 As System.Windows.Forms.Button
    Friend WithEvents Command3 As System.Windows.Forms.Button
    Friend WithEvents Command2 As System.Windows.Forms.Button
    Friend WithEvents Command1 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
#End Region

    Private AppName As String
    Private AppPath As String
End Class

' Stand-in for DevExpress.XtraEditors.ProgressBarControl, a commercial control that no registry
' here serves. It is the Windows Forms ProgressBar with only the members talroZa calls.
Namespace DevExpress.XtraEditors

  Public Class ProgressBarControl
    Inherits ProgressBar

    Private m_Properties As New ProgressBarSettings(Me)

    Public ReadOnly Property Properties() As ProgressBarSettings
      Get
        Return m_Properties
      End Get
    End Property

    ' The bar's position, read and written as a number.
    Public Property EditValue() As Object
      Get
        Return Value
      End Get
      Set(ByVal NewValue As Object)
        Value = CInt(NewValue)
      End Set
    End Property
  End Class

  Public Class ProgressBarSettings
    Private m_Bar As ProgressBar
    Private m_LookAndFeel As New LookAndFeelSettings

    Public Sub New(ByVal Bar As ProgressBar)
      m_Bar = Bar
    End Sub

    Public Property Maximum() As Integer
      Get
        Return m_Bar.Maximum
      End Get
      Set(ByVal Value As Integer)
        m_Bar.Maximum = Value
      End Set
    End Property

    ' Whether the bar shows its title; kept for the caller, the plain bar draws none.
    Public Property ShowTitle() As Boolean

    Public ReadOnly Property LookAndFeel() As LookAndFeelSettings
      Get
        Return m_LookAndFeel
      End Get
    End Property
  End Class

  Public Class LookAndFeelSettings
    ' Whether the bar follows the application's default look; the plain bar always does.
    Public Property UseDefaultLookAndFeel() As Boolean = True
  End Class

End Namespace

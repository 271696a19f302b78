' Stand-in for the smaller Infragistics controls: UltraProgressBar on the WinForms ProgressBar,
' UltraScrollBar on VScrollBar, UltraTabControl on TabControl and UltraToolTipManager on ToolTip.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinProgressBar

    Public Enum ProgressBarStyle
        [Default] = 0
        Continuous = 1
        Segmented = 2
    End Enum

    Public Class UltraProgressBar
        Inherits ProgressBar
        Implements ISupportInitialize

        ''' <summary>Shows the percentage as text over the bar.</summary>
        Public Property TextVisible As Boolean = True

        Public Property Min As Integer
            Get
                Return Minimum
            End Get
            Set(ByVal value As Integer)
                Minimum = value
            End Set
        End Property

        Public Property Max As Integer
            Get
                Return Maximum
            End Get
            Set(ByVal value As Integer)
                Maximum = value
            End Set
        End Property

        ''' <summary>
        ''' In this stub Segmented and Default both become Blocks, and both read back as Default.
        ''' </summary>
        Public Shadows Property Style As ProgressBarStyle
            Get
                Return If(MyBase.Style = Windows.Forms.ProgressBarStyle.Continuous, ProgressBarStyle.Continuous, ProgressBarStyle.Default)
            End Get
            Set(ByVal value As ProgressBarStyle)
                MyBase.Style = If(value = ProgressBarStyle.Continuous, Windows.Forms.ProgressBarStyle.Continuous, Windows.Forms.ProgressBarStyle.Blocks)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinScrollBar

    Public Class UltraScrollBar
        Inherits VScrollBar
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinTabControl

    Public Class UltraTabControl
        Inherits TabControl
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinToolTip

    Public Class UltraToolTipInfo
        Public Property ToolTipText As String
        Public ReadOnly Property Appearance As New Appearance
    End Class

    ''' <summary>Tool tips of the controls inside ContainingControl, shown by a WinForms ToolTip.</summary>
    Public Class UltraToolTipManager
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly m_Tip As New ToolTip

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>
        ''' ContainingControl and each UltraToolTipInfo.Appearance are stored but never used here.
        ''' Only the tip text reaches the WinForms ToolTip.
        ''' </summary>
        Public Property ContainingControl As Control

        Public Property AutoPopDelay As Integer
            Get
                Return m_Tip.AutoPopDelay
            End Get
            Set(ByVal value As Integer)
                m_Tip.AutoPopDelay = value
            End Set
        End Property

        Public Property InitialDelay As Integer
            Get
                Return m_Tip.InitialDelay
            End Get
            Set(ByVal value As Integer)
                m_Tip.InitialDelay = value
            End Set
        End Property

        Public Sub SetUltraToolTip(ByVal control As Control, ByVal info As UltraToolTipInfo)
            m_Tip.SetToolTip(control, If(info Is Nothing, Nothing, info.ToolTipText))
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_Tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

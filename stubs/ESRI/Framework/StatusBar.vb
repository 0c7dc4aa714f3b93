' Stand-in for the host library's status bar (ESRI.ArcGIS.esriSystem IStatusBar and its step progressor): keeps
' the message, the progress range and position, and tells the host window when they change.

Namespace ESRI.ArcGIS.esriSystem

    Public Interface IStepProgressor
        Property MinRange As Integer
        Property MaxRange As Integer
        Property StepValue As Integer
        Property Position As Integer
        Property Message As String
        Sub [Step]()
        Sub Show()
        Sub Hide()
    End Interface

    Public Interface IStatusBar
        ''' <summary>The text of a pane (0 is the message pane).</summary>
        WriteOnly Property Message(ByVal pane As Integer) As String
        ReadOnly Property ProgressBar As IStepProgressor
        Sub ShowProgressBar(ByVal Message As String, ByVal min As Integer, ByVal max As Integer, ByVal [step] As Integer, ByVal onePanel As Boolean)
        Sub StepProgressBar()
        Sub HideProgressBar()
        Sub PlayProgressAnimation(ByVal playAnim As Boolean)
        Sub HideProgressAnimation()
    End Interface

    ''' <summary>The host's status bar: state only; the host window listens to Changed.</summary>
    Public Class AppStatusBar
        Implements IStatusBar

        Private ReadOnly m_progress As New StepProgressor(Me)
        Private m_message As String = ""

        ''' <summary>Raised after any change of the message, the progress bar or the animation.</summary>
        Public Event Changed As EventHandler

        Public ReadOnly Property MessageText As String
            Get
                Return m_message
            End Get
        End Property

        Public Property Animating As Boolean

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Text for any pane other than 0 is dropped in this stub, unlike ArcObjects, which sets
        ''' the text of the given pane.
        ''' </summary>
        Public WriteOnly Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
            Set(value As String)
                If pane = 0 Then
                    m_message = If(value, "")
                    OnChanged()
                End If
            End Set
        End Property

        Public ReadOnly Property ProgressBar As IStepProgressor Implements IStatusBar.ProgressBar
            Get
                Return m_progress
            End Get
        End Property

        Public ReadOnly Property Progressor As StepProgressor
            Get
                Return m_progress
            End Get
        End Property

        ''' <summary>
        ''' In this stub onePanel is ignored and nothing is drawn here; the progress values are only
        ''' stored, and the host window draws them when it hears Changed.
        ''' </summary>
        Public Sub ShowProgressBar(ByVal Message As String, ByVal min As Integer, ByVal max As Integer, ByVal [step] As Integer, ByVal onePanel As Boolean) Implements IStatusBar.ShowProgressBar
            m_progress.SetAll(Message, min, max, [step])
            m_progress.Show()
        End Sub

        Public Sub StepProgressBar() Implements IStatusBar.StepProgressBar
            m_progress.Step()
        End Sub

        Public Sub HideProgressBar() Implements IStatusBar.HideProgressBar
            m_progress.Hide()
        End Sub

        Public Sub PlayProgressAnimation(ByVal playAnim As Boolean) Implements IStatusBar.PlayProgressAnimation
            Animating = playAnim
            OnChanged()
        End Sub

        Public Sub HideProgressAnimation() Implements IStatusBar.HideProgressAnimation
            Animating = False
            OnChanged()
        End Sub
    End Class

    Public Class StepProgressor
        Implements IStepProgressor

        Private ReadOnly m_owner As AppStatusBar
        Private m_min, m_max, m_step, m_position As Integer
        Private m_message As String = ""

        Public Property Visible As Boolean

        Friend Sub New(ByVal owner As AppStatusBar)
            m_owner = owner
            m_max = 100
            m_step = 1
        End Sub

        Friend Sub SetAll(ByVal message As String, ByVal min As Integer, ByVal max As Integer, ByVal [step] As Integer)
            m_message = If(message, "")
            m_min = min
            m_max = max
            m_step = [step]
            m_position = min
        End Sub

        Public Property MinRange As Integer Implements IStepProgressor.MinRange
            Get
                Return m_min
            End Get
            Set(value As Integer)
                m_min = value
                m_owner.OnChanged()
            End Set
        End Property

        Public Property MaxRange As Integer Implements IStepProgressor.MaxRange
            Get
                Return m_max
            End Get
            Set(value As Integer)
                m_max = value
                m_owner.OnChanged()
            End Set
        End Property

        Public Property StepValue As Integer Implements IStepProgressor.StepValue
            Get
                Return m_step
            End Get
            Set(value As Integer)
                m_step = value
            End Set
        End Property

        Public Property Position As Integer Implements IStepProgressor.Position
            Get
                Return m_position
            End Get
            Set(value As Integer)
                m_position = value
                m_owner.OnChanged()
            End Set
        End Property

        Public Property Message As String Implements IStepProgressor.Message
            Get
                Return m_message
            End Get
            Set(value As String)
                m_message = If(value, "")
                m_owner.OnChanged()
            End Set
        End Property

        Public Sub [Step]() Implements IStepProgressor.Step
            m_position = Math.Min(m_max, m_position + m_step)
            m_owner.OnChanged()
        End Sub

        Public Sub Show() Implements IStepProgressor.Show
            Visible = True
            m_owner.OnChanged()
        End Sub

        Public Sub Hide() Implements IStepProgressor.Hide
            Visible = False
            m_owner.OnChanged()
        End Sub
    End Class

End Namespace

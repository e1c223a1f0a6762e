' Turns the drawing library's progress callbacks into ProgressChanged events that carry a state
' and a percentage. SetLimit arms a new run. The first MeterProgress after it raises Start at 0,
' and every MeterProgress raises Progress. Stop raises End at 100 once, and only if a run actually
' began. The Start overloads do nothing.
Imports Teigha.Runtime

Friend Class ExProgressMeter
	Inherits ProgressMeter

	Public Enum StateTypes
		None = 0
		Start
		Progress
		[End]
	End Enum
	'フラグごとの内容を指定するイベントハンドラ
	Public Delegate Sub ProgressChangedEventHandler(ByVal sender As Object, ByVal e As ProgressChangeEventArgs)
	' 進捗が変更されたときに発生するイベント
	Public Event ProgressChanged As ProgressChangedEventHandler

	#Region "フィールド"
	''' <summary>
	''' _count is the number of units reported so far, and _max is the limit from SetLimit.
	''' </summary>
	Private _count As Integer = 0, _max As Integer = 0
	Private _isStartEvent As Boolean = False
	Private _isEndEvent As Boolean = False
	#End Region

	Public Sub New()
	End Sub

	' 終点を設定します.
	Public Overrides Sub SetLimit(ByVal max As Integer)
		' Clears _isEndEvent, so a Stop before any progress raises nothing.
		Me._max = max
		Me._isStartEvent = True
		Me._isEndEvent = False
	End Sub

	' 1 単位作業を遂行します.
	Public Overrides Sub MeterProgress()

		'1単位作業が始まったら[開始]のイベントを発生し、フラグを下げる
		If Me._isStartEvent Then
			Me._isStartEvent = False

			Me._isEndEvent = True
			' Resetting here lets the meter be reused for the next run.
			Me._count = 0	' 現在の回数

			Me.OnProgressChanged(New ProgressChangeEventArgs(StateTypes.Start, 0))
			Me._count += 1
		End If
		'進捗のイベントを発生
		Me.OnProgressChanged(New ProgressChangeEventArgs(StateTypes.Progress, Me._count * 100 \ Me._max))
		Me._count += 1
	End Sub

	' 進行状況表示を開始します.
	Public Overrides Sub [Start]()
	End Sub

	' 進行状況表示を開始します.
	Public Overrides Sub [Start](ByVal str As String)
	End Sub

	' 進行状況表示を終了します.
	Public Overrides Sub [Stop]()
		' 1 単位作業が終わっていなければ、終了のイベントを発生し、フラグを下げる
		If Me._isEndEvent Then
			' The flag is cleared first, so repeated Stop calls raise End only once.
			Me._isEndEvent = False
			Me.OnProgressChanged(New ProgressChangeEventArgs(StateTypes.[End], 100))
		End If
	End Sub

	' 進捗が変更された時に発生するイベントを発生させる
	Protected Sub OnProgressChanged(ByVal e As ProgressChangeEventArgs)
		RaiseEvent ProgressChanged(Me, e)
	End Sub

	' 進捗のイベントの内容を格納するイベント引数
	Public Class ProgressChangeEventArgs
		Inherits System.EventArgs

		Private _stateType As StateTypes = StateTypes.None
		Private _progressPercentage As Integer = 0

		Public Sub New(ByVal stateType As StateTypes, ByVal progressPercentage As Integer)
			Me._stateType = stateType
			Me._progressPercentage = progressPercentage
		End Sub

		Public ReadOnly Property StateType As StateTypes
			Get
				Return Me._stateType
			End Get
		End Property

		Public ReadOnly Property ProgressPercentage As Integer
			Get
				Return Me._progressPercentage
			End Get
		End Property
	End Class
End Class

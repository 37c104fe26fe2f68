' Stand-in for the charting host's part: a chart that holds one indicator's bars, heap, first parameter,
' Success and plots, and calls the indicator once a bar as the host does.

Public Class Chart
    Implements NTIndicatorObjects, IItselfObj, IParamObj, INTLibObj

    Private ReadOnly plugIn As IIDLIndicator
    Private ReadOnly data As New DataSeries()
    Private ReadOnly indicatorHeap As New IndicatorHeap()
    Private ReadOnly plots As New Dictionary(Of Integer, Double)
    Private ReadOnly nested As New Dictionary(Of Integer, INestedIndicatorObj)

    Public Sub New(indicator As IIDLIndicator, param1 As String)
        plugIn = indicator
        Str = param1
    End Sub

    ' Adds a bar (NaN for an invalid one), calls the indicator and gives back its Plot(1),
    ' or Nothing when it set Success to False or plotted nothing.
    Public Function AddBar(value As Double) As Double?
        data.Bars.Add(value)
        plots.Clear()
        Success = True
        plugIn.IDLCallEx(Me)
        Dim plot As Double
        If Success AndAlso plots.TryGetValue(1, plot) Then Return plot
        Return Nothing
    End Function

    Public Function ItSelf() As IItselfObj Implements NTIndicatorObjects.ItSelf
        Return Me
    End Function

    Public Function Heap() As IHeapObj Implements NTIndicatorObjects.Heap
        Return indicatorHeap
    End Function

    Public Function Param1() As IParamObj Implements NTIndicatorObjects.Param1
        Return Me
    End Function

    Public Function Data1() As IDataObj Implements NTIndicatorObjects.Data1
        Return data
    End Function

    Public Function NTLib() As INTLibObj Implements NTIndicatorObjects.NTLib
        Return Me
    End Function

    Public Property Success As Boolean Implements IItselfObj.Success

    Public WriteOnly Property Plot(index As Integer) As Double Implements IItselfObj.Plot
        Set(value As Double)
            plots(index) = value
        End Set
    End Property

    Public Function UpdateIndicatorEx(id As Integer) As INestedIndicatorObj Implements IItselfObj.UpdateIndicatorEx
        Return nested.GetValueOrDefault(id)
    End Function

    ' Serves the built-in "average" of data series 1, its period from params(0).
    Public Function MakeIndicatorEx(name As String, id As Integer, indicator As String, links() As String, params() As String) As INestedIndicatorObj Implements IItselfObj.MakeIndicatorEx
        If indicator <> "average" Then Throw New NotSupportedException(indicator)
        nested(id) = New NestedAverage(data, CInt(params(0)))
        Return nested(id)
    End Function

    Public ReadOnly Property Str As String Implements IParamObj.Str

    Public ReadOnly Property Int As Integer Implements IParamObj.Int
        Get
            Return CInt(Str)
        End Get
    End Property

    Public Function Round(value As Double) As Double Implements INTLibObj.Round
        Return Math.Round(value)
    End Function
End Class

' The chart's data series 1; an invalid bar is held as NaN.
Friend Class DataSeries
    Implements IDataObj

    Friend ReadOnly Bars As New List(Of Double)

    Public ReadOnly Property Valid(barsAgo As Integer) As Boolean Implements IDataObj.Valid
        Get
            Return barsAgo < Bars.Count AndAlso Not Double.IsNaN(Value(barsAgo))
        End Get
    End Property

    Public ReadOnly Property Value(barsAgo As Integer) As Double Implements IDataObj.Value, IDataObj.Item
        Get
            Return Bars(Bars.Count - 1 - barsAgo)
        End Get
    End Property
End Class

' The indicator's heap, kept from bar to bar; empty until Allocate.
Friend Class IndicatorHeap
    Implements IHeapObj

    Private slots As Double() = {}

    Public ReadOnly Property Size As Integer Implements IHeapObj.Size
        Get
            Return slots.Length
        End Get
    End Property

    Public Sub Allocate(size As Integer) Implements IHeapObj.Allocate
        ReDim slots(size - 1)
    End Sub

    Public Sub Fill(first As Integer, last As Integer, value As Double) Implements IHeapObj.Fill
        Array.Fill(slots, value, first, last - first + 1)
    End Sub

    Public Property Value(index As Integer) As Double Implements IHeapObj.Value, IHeapObj.Item
        Get
            Return slots(index)
        End Get
        Set(value As Double)
            slots(index) = value
        End Set
    End Property
End Class

' The built-in "average": at a bar whose data is valid, the mean of the last N valid values once N stand.
Friend Class NestedAverage
    Implements INestedIndicatorObj

    Private ReadOnly data As DataSeries
    Private ReadOnly period As Integer

    Public Sub New(data As DataSeries, period As Integer)
        Me.data = data
        Me.period = period
    End Sub

    ' The last N valid values up to the bar barsAgo, fewer while fewer stand.
    Private Function Window(barsAgo As Integer) As List(Of Double)
        Return data.Bars.Take(data.Bars.Count - barsAgo).Where(Function(v) Not Double.IsNaN(v)).TakeLast(period).ToList()
    End Function

    Public ReadOnly Property Valid(barsAgo As Integer) As Boolean Implements INestedIndicatorObj.Valid
        Get
            Return data.Valid(barsAgo) AndAlso Window(barsAgo).Count = period
        End Get
    End Property

    Public ReadOnly Property Value(barsAgo As Integer) As Double Implements INestedIndicatorObj.Value
        Get
            Return Window(barsAgo).Average()
        End Get
    End Property
End Class

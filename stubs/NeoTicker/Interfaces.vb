' Stand-in for the charting host's NeoTicker interfaces: only the members that the indicators call.

Public Interface IIDLIndicator
    Function IDLCallEx(NTIndicatorObjects As NTIndicatorObjects) As Double
End Interface

Public Interface NTIndicatorObjects
    Function ItSelf() As IItselfObj
    Function Heap() As IHeapObj
    Function Param1() As IParamObj
    Function Data1() As IDataObj
    Function NTLib() As INTLibObj
End Interface

Public Interface IItselfObj
    Property Success As Boolean
    WriteOnly Property Plot(index As Integer) As Double
    Function UpdateIndicatorEx(id As Integer) As INestedIndicatorObj
    Function MakeIndicatorEx(name As String, id As Integer, indicator As String, links() As String, params() As String) As INestedIndicatorObj
End Interface

Public Interface INestedIndicatorObj
    ReadOnly Property Valid(barsAgo As Integer) As Boolean
    ReadOnly Property Value(barsAgo As Integer) As Double
End Interface

Public Interface IDataObj
    ReadOnly Property Valid(barsAgo As Integer) As Boolean
    ReadOnly Property Value(barsAgo As Integer) As Double
    Default ReadOnly Property Item(barsAgo As Integer) As Double
End Interface

Public Interface IHeapObj
    ReadOnly Property Size As Integer
    Sub Allocate(size As Integer)
    Sub Fill(first As Integer, last As Integer, value As Double)
    Property Value(index As Integer) As Double
    Default Property Item(index As Integer) As Double
End Interface

Public Interface IParamObj
    ReadOnly Property Str As String
    ReadOnly Property Int As Integer
End Interface

Public Interface INTLibObj
    Function Round(value As Double) As Double
End Interface

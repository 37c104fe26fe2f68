''' <summary>
''' Plots the current value of a nested NeoTicker "average" indicator, built from the first
''' parameter's text, as this indicator's first plot.
''' </summary>
<ComClass()> _
Public Class MainIDL
Implements NeoTicker.IIDLIndicator
Public Function IDLCallEx(ByVal NTIndicatorObjects As NeoTicker.NTIndicatorObjects) As Double Implements NeoTicker.IIDLIndicator.IDLCallEx
Dim Param1 As NeoTicker.IParamObj
Dim ItSelf As NeoTicker.IItselfObj
Dim myAvg As NeoTicker.INestedIndicatorObj
With NTIndicatorObjects
    'first, get back all needed objects from the container
    Param1 = .Param1
    ItSelf = .ItSelf
End With
myAvg = ItSelf.UpdateIndicatorEx(1)
' Built only when UpdateIndicatorEx(1) returns Nothing.
If IsNothing(myAvg) Then myAvg = ItSelf.MakeIndicatorEx("myavg", 1, "average", New String() {"1"}, New String() {CStr(Param1.Str)})
If myAvg.Valid(0) Then
    ItSelf.Plot(1) = myAvg.Value(0)
Else
    ' An invalid average leaves plot 1 unset and marks the call unsuccessful.
    ItSelf.Success = False
End If
IDLCallEx = 0
End Function
End Class

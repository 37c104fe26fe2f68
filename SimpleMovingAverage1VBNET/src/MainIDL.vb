Option Explicit On
Option Strict On

Imports NeoTicker
Imports System.Runtime.InteropServices

<ComClass(), _
 ComVisible(True)> _
Public Class MainIDL
    Implements IIDLIndicator

    Public Function IDLCallEx(ByVal NTIndicatorObjects As NTIndicatorObjects) As Double Implements IIDLIndicator.IDLCallEx
        Dim SumSlot, SavedCount, PeriodsCount, CountSlot, ListOffset As Integer
        Dim LastData, Sum As Double
        'requested objects are..
        Dim Heap As IHeapObj
        Dim Data1 As IDataObj
        Dim Param1 As IParamObj
        Dim ItSelf As IItselfObj
        Dim NTLib As INTLibObj
        'release the parent reference immediately
        With NTIndicatorObjects
            Heap = .Heap           'request the Heap object
            Data1 = .Data1          'request the Data1 object
            Param1 = .Param1        'request the Param1 object
            ItSelf = .ItSelf        'request the ItSelf object
            NTLib = .NTLib          'request the NTLib object
        End With
        PeriodsCount = Param1.Int
        If (Heap.Size = 0) Then         'first launch, allocate heap
            ' Slots 0 to N-1 hold the window, slot N the stored-value count, slot N+1 the next
            ' write index, slot N+2 the running sum.
            Heap.Allocate(PeriodsCount + 3)                 'allocate the heap
            Heap.Fill(0, PeriodsCount + 2, 0.0!)            'fill the heap
        End If
        ' Invalid bars leave the window untouched, so the average covers the last N valid points.
        If (Data1.Valid(0) = False) Then           'current data invalid
            ItSelf.Success = False          'exit and do nothing
            Exit Function
        End If

        With NTLib
            CountSlot = PeriodsCount
            ListOffset = PeriodsCount + 1
            SumSlot = PeriodsCount + 2

            ' The heap holds doubles, so the count and index are rounded back to integers.
            SavedCount = CInt(.Round(Heap(CountSlot)))
            ListOffset = CInt(.Round(Heap(ListOffset)))

            Sum = Heap(SumSlot)
            If (SavedCount < PeriodsCount) Then
                SavedCount = SavedCount + 1
                Heap(CountSlot) = SavedCount
            Else
                ' Once full, the write slot holds the oldest value; removing it before overwriting
                ' keeps Sum equal to the window total.
                Sum = Sum - Heap(ListOffset)
            End If

            'put in the list and put into the sum
            LastData = Data1(0)
            Heap(ListOffset) = LastData
            Sum = Sum + LastData
            Heap(SumSlot) = Sum
            'increment offset
            ListOffset = ListOffset + 1
            ' Wrap the ring; with N=3 the index runs 0,1,2,0.
            If (ListOffset >= PeriodsCount) Then
                ListOffset = 0
            End If
            Heap(PeriodsCount + 1) = ListOffset

            ' With N=3 and values 1,2,3, the third call plots 2.
            If (SavedCount >= PeriodsCount) Then
                'enough data, assign an average value to the first output
                ItSelf.Plot(1) = Sum / PeriodsCount
            Else
                'not enough data
                ItSelf.Success = False
            End If
        End With
    End Function
End Class

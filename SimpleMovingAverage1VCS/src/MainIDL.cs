/*
 * Keeps a running sum of the last Param1 valid bars in a heap ring buffer, with trailing slots for
 * the count, the next write index and the sum, so each bar costs constant work.
 */
using System;
using System.Security;

namespace SimpleMovingAverage1VCS
{
    [SuppressUnmanagedCodeSecurity]
    public class MainIDL : NeoTicker.IIDLIndicator
    {
        double NeoTicker.IIDLIndicator.IDLCallEx(NeoTicker.NTIndicatorObjects NTIndicatorObjects)
        {
            NeoTicker.IItselfObj itSelf = NTIndicatorObjects.ItSelf();
            NeoTicker.IHeapObj heap = NTIndicatorObjects.Heap();
            NeoTicker.IParamObj param1 = NTIndicatorObjects.Param1();
            NeoTicker.IDataObj data1 = NTIndicatorObjects.Data1();
            int param = param1.Int;
            // The heap is allocated only on the first call.
            if (heap.Size == 0)
            {
                heap.Allocate(param + 3);
                heap.Fill(0, param + 2, 0);
            }
            // Invalid bars leave the state untouched and plot nothing.
            if (data1.get_Valid(0) == false)
            {
                itSelf.Success = false;
                return (0);
            }
            int countSlot = param;
            int nextSlot = param + 1;
            int sumSlot = param + 2;
            int count = Convert.ToInt32(heap.get_Value(countSlot));
            int next = Convert.ToInt32(heap.get_Value(nextSlot));
            double sum = heap.get_Value(sumSlot);
            // Once the window is full, slot next holds the oldest value, which leaves the sum
            // before being overwritten; with Param1 3, values 1, 2 and 3 sum to 6, then 4 replaces
            // 1, giving 9.
            if (count >= param)
                sum -= heap.get_Value(next);
            else
                heap.set_Value(countSlot, ++count);
            double tick = data1.get_Value(0);
            heap.set_Value(next, tick);
            sum += tick;
            heap.set_Value(sumSlot, sum);
            ++next;
            if (next >= param)
                next = 0;
            heap.set_Value(nextSlot, next);
            // No plot until the window fills.
            if (count >= param)
                itSelf.set_Plot(1, sum / param);
            else
                itSelf.Success = false;
            return 0;
        }
    }
}

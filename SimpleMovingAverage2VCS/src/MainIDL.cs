/*
 * Plots the current value of a nested average indicator as this indicator's output, building that
 * average from the first string parameter when none is returned yet, and clears Success when the
 * average's value is not valid.
 */
using NeoTicker;
using System.Security;

namespace SimpleMovingAverage2VCS
{
    [SuppressUnmanagedCodeSecurity]
    public class MainIDL : IIDLIndicator
    {
        #region IIDLIndicator Members

        double IIDLIndicator.IDLCallEx(NTIndicatorObjects NTIndicatorObjects)
        {
            IItselfObj objItself = NTIndicatorObjects.ItSelf();
            INestedIndicatorObj objMyAvg = objItself.UpdateIndicatorEx(1);
            // A null result leads to creating the average, with the parameter string as its source
            // and "1" as its other argument.
            if (objMyAvg == null)
            {
                IParamObj objParam = NTIndicatorObjects.Param1();
                string IndicatorString = (string)objParam.Str;
                objMyAvg = objItself.MakeIndicatorEx("myavg", 1, "average", new string[] { "1" }, new string[] { IndicatorString });
            }
            if (objMyAvg.get_Valid(0))
            {
                objItself.set_Plot(1, objMyAvg.get_Value(0));
            }
            else objItself.Success = false;
            return 0;
        }

        #endregion
    }
}

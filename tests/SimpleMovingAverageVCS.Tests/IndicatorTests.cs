/*
 * Checks both indicators with window 3: no plot before three valid bars or on the NaN bar, which
 * the window skips, so 3, 4 and 5 average to 4.
 */
using System;
using System.Linq;
using NeoTicker;
using Xunit;

public class IndicatorTests
{
    [Theory]
    [InlineData(typeof(SimpleMovingAverage1VCS.MainIDL))]
    [InlineData(typeof(SimpleMovingAverage2VCS.MainIDL))]
    public void PlotsTheMeanOfTheLastThreeValidBars(Type indicator)
    {
        var chart = new Chart((IIDLIndicator)Activator.CreateInstance(indicator), "3");
        double?[] plots = new[] { 1, 2, 3, 4, double.NaN, 5 }.Select(chart.AddBar).ToArray();
        Assert.Equal(new double?[] { null, null, 2, 3, null, 4 }, plots);
    }
}

// Does the host's part: makes the indicator from its ProgId (namespace.MainIDL, in the assembly named like
// its namespace), makes a chart with Param1, feeds it one bar a value (not a number: an invalid bar)
// and prints each value with what the indicator plotted, or - when it plotted nothing.
// Usage: dotnet run --project example -- ProgId Param1 Value...
using System;
using System.Globalization;
using NeoTicker;

string progId = args[0];
Type type = Type.GetType($"{progId}, {progId[..progId.LastIndexOf('.')]}", throwOnError: true);
var chart = new Chart((IIDLIndicator)Activator.CreateInstance(type), args[1]);
foreach (string text in args[2..])
{
    double value = double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out double number) ? number : double.NaN;
    Console.WriteLine($"{text} {chart.AddBar(value)?.ToString(CultureInfo.InvariantCulture) ?? "-"}");
}

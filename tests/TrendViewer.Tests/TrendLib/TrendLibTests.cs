/*
 * Tests the trend library's value types: variant arithmetic and comparison, value arrays with
 * searching, bounding and ring order, curve arrays with interpolation and a shared x array, value
 * ranges, and time zone conversion. Values go in through V and come back out through D, and each
 * test checks worked numbers.
 */
using System;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using Xunit;
using TimeZoneInfo = LANTAVIA.Libraries.TrendLib.TimeZoneInfo;

namespace TrendViewer.Tests.TrendLib
{
    public class TrendLibTests
    {
        private static CVariantValue<double> V(double v) { return new CVariantValue<double>(v); }

        /// <summary>
        /// Reads the double out through GetValue's ref parameter.
        /// </summary>
        private static double D(CVariantValue<double> v) { double d = 0; v.GetValue(ref d); return d; }

        [Fact]
        public void VariantKeepsConstantZeroAndComputesByValue()
        {
            // Zero made from a constant has a value and is not Empty, yet counts as IsNull; a
            // variant made from TypeCode.Empty is Empty, and a float argument still gives a Double
            // variant.
            Assert.False(new CVariantValue<double>(0).IsEmpty);
            Assert.Equal(TypeCode.Double, new CVariantValue<double>(0.0f).DataType);
            Assert.True(new CVariantValue<double>((object)TypeCode.Empty).IsEmpty);
            Assert.True(V(0).IsNull);
            Assert.Equal(7.5, D(V(2.5) + V(5)));
            Assert.Equal(2.0, D(V(10) / V(5)));
            Assert.True(V(3) == V(3.0) && V(3) != V(4) && V(2) < V(3) && V(3) >= V(3));
            Assert.Equal(3.0, D(CVariantValue<double>.Max(V(1), V(3))));
            var calibrated = V(4);
            calibrated.CalcCalibrate(V(1), V(2));
            // CalcCalibrate turns 4 into 9, which equals 1 + 2 × 4 for the arguments 1 and 2.
            Assert.Equal(9.0, D(calibrated));
            var i = new CVariantValue<int>(TypeCode.Int32);
            i.SetConvertValue(2.6);
            int n = 0;
            i.GetValue(ref n);
            // SetConvertValue rounds 2.6 up to 3 rather than cutting it to 2.
            Assert.Equal(3, n);
        }

        [Fact]
        public void ValueArrayAddsFindsAndCalibrates()
        {
            var array = new CDblValueArray();
            array.Create(8, 8, TypeCode.Double);
            foreach (double d in new[] { 1.0, 5.0, 3.0, 9.0 })
                Assert.Equal(CValueArrayEnum.eVaError.vaNoError, array.AddValue(V(d), true));
            Assert.Equal(4, array.GetCount());
            // Over 1, 5, 3, 9 at indexes 0 to 3: 3 is at index 2, the first value above 4 is 5 at
            // index 1, min and max come back as indexes 0 and 3, and the average is 18 / 4 = 4.5.
            Assert.Equal(2, array.Find(0, V(3)));
            Assert.Equal(1, array.FindGreater(0, V(4)));
            int min = -1, max = -1;
            array.FindMinMax(ref min, ref max);
            Assert.Equal(0, min);
            Assert.Equal(3, max);
            Assert.Equal(4.5, D(array.GetAverage()));
            Assert.Equal(CValueArrayEnum.eVaError.vaWrongType, array.AddValue(new CVariantValue<double>(TypeCode.Int32), false));
        }

        [Fact]
        public void FindLessFromAStartAboveZero()
        {
            var array = new CDblValueArray();
            array.Create(16, 16, TypeCode.Double);
            for (int i = 1; i <= 10; i++) array.AddValue(V(i), true);
            // With 1 to 10 at indexes 0 to 9, the search from index 5 gives the last index whose
            // value is still below the bound: 9.5 gives index 8 (value 9), and 7.5 gives index 6
            // (value 7).
            Assert.Equal(8, array.FindLess(5, V(9.5)));
            Assert.Equal(6, array.FindLess(5, V(7.5)));
        }

        private static double[] Values(CDblValueArray array)
        {
            var values = new double[array.GetCount()];
            for (int i = 0; i < values.Length; i++) values[i] = D(array.GetValue(i));
            return values;
        }

        [Fact]
        public void LimitKeepsTheNewestAndUnlimitTurnsTheRingOldestFirst()
        {
            var array = new CDblValueArray();
            array.Create(8, 8, TypeCode.Double);
            for (int i = 1; i <= 10; i++) array.AddValue(V(i), true);
            array.SetBound(4);
            // Bounding ten values to four keeps the newest four, 7 to 10.
            Assert.Equal(new[] { 7.0, 8, 9, 10 }, Values(array));

            var ring = new CDblValueArray();
            ring.Create(4, 0, TypeCode.Double);
            // Four slots take six values: afterwards index 0 reads 3, so index 1 is the slot
            // holding 4, the one SetValue overwrites.
            for (int i = 1; i <= 6; i++) ring.AddValue(V(i), false);
            ring.SetValue(1, V(40), false);   // a wrapped ring is written where it is read
            Assert.Equal(new[] { 3.0, 40, 5, 6 }, Values(ring));
            ring.SetValue(1, V(4), false);
            ring.SetBound(0);
            ring.StopCycle(true);
            // Removing the bound and stopping the cycle keep the read order 3, 4, 5, 6.
            Assert.Equal(new[] { 3.0, 4, 5, 6 }, Values(ring));
        }

        [Fact]
        public void CurveArrayStoresPointsWithState()
        {
            var curve = new CCurveArray();
            curve.Create(16, TypeCode.Double);
            curve.AddValue(new CCurveValue(V(1), V(10), new CVariantValue<int>(2)));
            curve.AddValue(V(2), V(20), new CVariantValue<int>(TypeCode.Empty));
            CCurveValue point = null;
            Assert.Equal(CValueArrayEnum.eVaError.vaNoError, curve.GetValue(1, ref point));
            Assert.Equal(2.0, D(point.GetX));
            Assert.Equal(20.0, D(point.GetY));
            curve.AddValue(V(3), V(15), new CVariantValue<int>(TypeCode.Empty));
            curve.AddValue(V(4), V(40), new CVariantValue<int>(TypeCode.Empty));
            var y = new CVariantValue<double>(TypeCode.Double);
            Assert.True(curve.GetInterpolateYValue(V(2.5), ref y));
            // x 2.5 lies halfway between (2, 20) and (3, 15), so y = 20 + 0.5 × (15 − 20) = 17.5.
            Assert.Equal(17.5, D(y));
            curve.AddValue(V(5), V(40), new CVariantValue<int>(TypeCode.Empty));
            Assert.True(curve.GetInterpolateYValue(V(4.5), ref y));   // a level segment
            Assert.Equal(40.0, D(y));
        }

        [Fact]
        public void CurveArrayIsCreatedAgainAndDeletedWithoutItsSharedX()
        {
            var curve = new CCurveArray();
            Assert.True(curve.Create(16, TypeCode.DateTime));
            Assert.True(curve.Create(16, TypeCode.DateTime));   // the x array holds doubles
            curve.AddValue(V(1), V(10), new CVariantValue<int>(TypeCode.Empty));
            var other = new CCurveArray();
            other.Create(16, TypeCode.Double);
            other.SetSharedX(ref curve);
            other.Delete();
            // Deleting the array that borrowed curve's x values ends the sharing but leaves
            // curve's single x value in place.
            Assert.False(other.IsSharedX());
            Assert.Equal(1, curve.GetXValues().GetCount());
        }

        [Fact]
        public void RangeIntersectsUnitesAndTestsMembership()
        {
            var range = new CVariantValueRange(0.0, 10.0);
            range.Intersect(new CVariantValueRange(5.0, 20.0));
            Assert.Equal(5.0, D(range.GetMin()));
            Assert.Equal(10.0, D(range.GetMax()));
            Assert.True(range.IsInRange(V(7)));
            Assert.False(range.IsInRange(V(11)));
            range.Union(new CVariantValueRange(-1.0, 2.0));
            Assert.Equal(-1.0, D(range.GetMin()));
            range.Intersect(new CVariantValueRange(50.0, 60.0));
            // [5, 10] joined with [-1, 2] gives [-1, 10], and intersecting that with the disjoint
            // [50, 60] leaves a null range.
            Assert.True(range.IsNull());
            Assert.True(new CVariantValueRange(1.0, 2.0) == new CVariantValueRange(1.0, 2.0));
        }

        [Fact]
        public void TimeZonesResolveByNameAndConvert()
        {
            TimeZoneInfo tzi = null;
            Assert.True(TimeZoneInfo.GetTimeZoneInfoFromName("W. Europe Standard Time", ref tzi));
            // Bias is in minutes with UTC = local + bias, so -60 is one hour ahead of UTC; in July
            // the daylight hour adds to it, and 12:00 local is 10:00 UTC.
            Assert.Equal(-60, tzi.TimeZoneStruct.Bias);
            Assert.Equal(-60, tzi.GetDaylightHashCode());
            var summer = new DateTime(2020, 7, 1, 12, 0, 0);
            Assert.True(tzi.IsDaylightSavingTime(summer));
            Assert.Equal(new DateTime(2020, 7, 1, 10, 0, 0), tzi.ToUniversalTime(summer));
            Assert.Equal(summer, tzi.ToLocalTime(new DateTime(2020, 7, 1, 10, 0, 0)));
            Assert.False(TimeZoneInfo.GetTimeZoneInfoFromName("No Such Zone", ref tzi));
            var winter = new DateTime(2020, 1, 1, 12, 0, 0).ToOADate();
            double value = winter;
            TimeZoneInfo london = null;
            Assert.True(TimeZoneInfo.GetTimeZoneInfoFromName("GMT Standard Time", ref london));
            new CTimeZoneValue(london).ConvertUTC(tzi, ref value);
            // At 12:00 on 1 January, W. Europe Standard Time is one hour ahead of GMT Standard
            // Time, and the value ends one hour (1/24 of an OLE Automation day) earlier.
            Assert.Equal(winter - 1 / 24.0, value, 6);
        }
    }
}

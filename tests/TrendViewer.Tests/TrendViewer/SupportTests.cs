/*
 * Exercises the small helper types beneath the view directly, with no window shown. It covers a
 * bit mask's single-bit and range operations and its run counting, the zoom field of the global
 * data beside its other flags, and the row and column bookkeeping of the scale matrix. It also
 * checks a typed curve list that refuses an object of another class. Each test builds fresh
 * objects, so the tests share no state.
 */
using LANTAVIA.Libraries;
using TrendViewer3.Net20;
using Xunit;

namespace TrendViewer.Tests.TrendViewer
{
    // The support classes of 003 that the view rests on.
    public class SupportTests
    {
        [Fact]
        public void BitmaskRangesKeepTheirNeighbours()
        {
            var mask = new CBitmask();
            mask.Set(2);
            mask.Set(5, true);
            // The value 2 is binary 10, so bit 4 becomes set and bit 3 cleared, while bits 2 and
            // 5, set just before, must survive the range write.
            mask.SetBits(4, 2, new CBitmask(2));       // bits 3..4 = 2
            Assert.Equal(2UL, (ulong)mask.GetRangeBits(4, 2));
            Assert.True(mask.IsSet(2) && mask.IsSet(4) && mask.IsSet(5) && !mask.IsSet(3));
            mask.Reset(5);
            Assert.False(mask.IsSet(5));
            Assert.Equal(0, new CBitmask().SequenceOf(1));
            // 0x1C is binary 11100, one unbroken run of three ones, so the answer is 3; an empty
            // mask gives 0 rather than an error.
            Assert.Equal(3, new CBitmask(0x1C).SequenceOf(1));
            // 0x5 is binary 101, whose ones are split by a zero, and such a broken run yields -1.
            Assert.Equal(-1, new CBitmask(0x5).SequenceOf(1));
            mask.Clear();
            Assert.True(mask.IsClear);
        }

        [Fact]
        public void ZoomStateLeavesTheOtherFlags()
        {
            // Setting the zoom must touch only its own part of the shared flags, so the docking
            // flag set first is read back unchanged.
            var data = new CTrendGlobalData();
            data.SetDockingScales(true);
            data.SetZoom(enumTrendZoom.tzLassoZoom);
            Assert.Equal(enumTrendZoom.tzLassoZoom, data.GetZoom());
            Assert.True(data.GetDockingScales());
            Assert.True(data.GetInteractive());
            data.SetZoom(enumTrendZoom.tzNoZoom);
            Assert.Equal(enumTrendZoom.tzNoZoom, data.GetZoom());
        }

        [Fact]
        public void ScaleMatrixCountsRowsAndColumns()
        {
            var matrix = new CTrendScaleMatrix();
            // The first argument is the row and the second the column, as the resets below prove:
            // only that reading leaves one row after removing row 1.
            matrix.Set(0, 0);
            matrix.Set(1, 0);
            matrix.Set(0, 1);
            Assert.True(matrix.IsSet(1, 0));
            Assert.Equal(2, matrix.GetColCount());
            Assert.Equal(2, matrix.GetRowCount());
            // Column 0 holds rows 0 and 1, and row 1 holds only column 0.
            Assert.Equal(2, matrix.GetRowCount(0));
            Assert.Equal(1, matrix.GetColCount(1));
            Assert.True(matrix.IsValid(3, 3));
            // Column 3 lies outside a 3 by 3 grid, so one such cell is enough to make the whole
            // matrix invalid.
            matrix.Set(0, 3);
            Assert.False(matrix.IsValid(3, 3));
            matrix.ResetCol(3);
            matrix.ResetRow(1);
            // Removing column 3 drops the cell (0,3) and removing row 1 drops (1,0), leaving (0,0)
            // and (0,1): one row whose first column is 0.
            Assert.Equal(1, matrix.GetRowCount());
            Assert.Equal(0, matrix.GetFirstCol());
        }

        [Fact]
        public void ObiatorListTakesOnlyItsClass()
        {
            var curves = new CTrendCurveList();
            curves.Add(new CTrendCurve(0, global::TrendViewer3.Net20.TrendViewer.tvGraphicMode.gGDI), true);
            // A Y scale is not a curve, so the list keeps only the first object and its count
            // stays at 1.
            curves.Add(new CTrendYScale(0), true);
            Assert.Equal(1, curves.GetCount());
        }
    }
}

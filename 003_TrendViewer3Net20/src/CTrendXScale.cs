/*
 * Implements the horizontal trend scale: it supplies X aux lines and projections, forwards
 * base-class change notifications to the X event helpers, and keeps a time zone that is exposed
 * only while the scale type is tsTime. ResetState loads the range and grids from gXBasicTable by
 * scale type, and SetTimeZoneName updates and refreshes the scale after a successful lookup.
 */
using System;
using System.Windows.Forms;
using LANTAVIA.Libraries.TrendLib;
using TimeZoneInfo = LANTAVIA.Libraries.TrendLib.TimeZoneInfo;

namespace TrendViewer3.Net20
{
    public class CTrendXScale : CTrendScale
    {
        private TimeZoneInfo m_TimeZoneInfo;

        /// <summary>
        /// A horizontal scale counts as inner when it is in the default group and on the last
        /// X-axis row of that group's matrix entry (with 3 rows, only row 2), or when it is in any
        /// other group and on row 0; vertical positions never count.
        /// </summary>
        private bool IsInnerScale(CTrendScaleMatrix[] matrix)
        {
            CScalePosition pos = GetPosition();
            if (!pos.IsHorizontal())
            {
                return false;
            }

            CScalePosition.eScaleGroup eGroup = pos.GetGroup();
            Int16 iRow = pos.GetRow();
            Int32 iRows = 0;

            if (eGroup == CScalePosition.eScaleGroup.scgDef)
            {
                iRows = matrix[(int)eGroup].GetRowCount(CScalePosition.eScaleSpace.scsXAxis);
                return (iRow == (iRows - 1));
            }

            iRows = 0;

            return (iRow == iRows);
        }

        protected internal override CScaleAuxLine CreateAuxLine(enumAuxLineTyp type)
		{
			// Grid requests get the grid variant; classic and any other type get the classic X aux
			// line.
			switch (type)
			{
			    case enumAuxLineTyp.tlClassic:
                    return new CXScaleAuxLine(type);
                case enumAuxLineTyp.tlGrid:
                    return new CXScaleAuxLineGrid(type);
                default:
                    return new CXScaleAuxLine(type);
			}
		}

        internal CTrendXScale(Int16 instId) : base(instId)
        {
            m_TimeZoneInfo = new TimeZoneInfo();
            // The field ends up holding CurrentTimeZone, whose Name is then set from the zone name
            // returned for the present local time.
            m_TimeZoneInfo = TimeZoneInfo.CurrentTimeZone;
            m_TimeZoneInfo.Name = m_TimeZoneInfo.GetTimeZoneName(DateTime.Now);
        }

        internal void Dispose()
        {
        }

        internal override void ScaleChanged()
        {
            XScaleChanged();
        }

        internal override void ScCurRangeChanged(CVariantValueRange range)
        {
            // Changed and changing both go through XScCurRangeChange; only the eFSType tag tells
            // them apart.
            var data = new CVariantData(Enums.eFSType.XScaleCurrentRangeChanged, range);
            XScCurRangeChange(data);
        }

        internal override void ScCurRangeChanging(CVariantValueRange range)
        {
            var data = new CVariantData(Enums.eFSType.XScaleCurrentRangeChanging, range);
            XScCurRangeChange(data);
        }

        internal override void ScalePosChanged()
        {
            XScalePosChanged();
        }

        internal override void ResetState()
        {
		    enumScaleTypes type = GetTypeScale();

            // The integer value of the scale type indexes gXBasicTable, so the table needs an
            // entry for each type.
            m_Range.SetDefault(gXBasicTable[(int)type].initRange.Clone(), gXBasicTable[(int)type].range.Clone());

			SetMainGrid(gXBasicTable[(int)type].mainGrid);
			SetSecGrid(gXBasicTable[(int)type].secGrid);
			SetDivGrid(gXBasicTable[(int)type].divGrid);

			SetIsInit(true);
        }

        internal override bool IsValidPosition(CScalePosition position, CTrendScaleGroups groups)
        {
            return position.IsHorizontal();
        }

        internal override TimeZoneInfo GetTimeZoneInfo()
        {
            // Non-time scales have no time zone, so this returns null and GetTimeZoneName returns
            // an empty name.
            if (GetTypeScale() == enumScaleTypes.tsTime)
            {
                return m_TimeZoneInfo.Clone();
            }

            return null;
        }

        internal override void SetTimeZoneInfo(TimeZoneInfo newValue)
        {
            m_TimeZoneInfo = newValue;
        }

        internal override string GetTimeZoneName()
        {
            if (GetTypeScale() == enumScaleTypes.tsTime)
            {
                return m_TimeZoneInfo.Name;
            }

            return string.Empty;
        }

        internal override bool SetTimeZoneName(string timeZoneName)
        {
            if (GetTypeScale() != enumScaleTypes.tsTime)
            {
                return false;
            }

            // The lookup writes into m_TimeZoneInfo through ref; only on success is the name set
            // and the scale updated and refreshed.
            if (TimeZoneInfo.GetTimeZoneInfoFromName(timeZoneName, ref m_TimeZoneInfo))
            {
                m_TimeZoneInfo.Name = timeZoneName;
                Update(33);
                Refresh();
                return true;
            }

            return false;
        }

        internal override CScaleProjection CreateProjection()
        {
            return new CXScaleProjection();
        }

        internal override CTrendScale.eClass GetScClass()
        {
            return (CTrendScale.eClass.xScale);
        }
    }
}

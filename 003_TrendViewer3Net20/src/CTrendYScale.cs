/*
 * Implements the vertical trend scale: it rejects the time type, supplies Y aux lines, forwards
 * base-class change notifications to the Y event helpers and loads its defaults from gYBasicTable
 * by scale type. Unlike the X scale, it may also sit on a horizontal position while XY mode is
 * enabled and usable, and in that case it picks the X projection.
 */
using System;
using System.Windows.Forms;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    public class CTrendYScale : CTrendScale
    {
        /// <summary>
        /// The numbering is zero-based, so dsYScale1 is 0 and dsYScale10 is 9; the row and column
        /// enums below follow the same numbering.
        /// </summary>
        public enum enumYScales
        {
            dsYScale1 = 0,
            dsYScale2,
            dsYScale3,
            dsYScale4,
            dsYScale5,
            dsYScale6,
            dsYScale7,
            dsYScale8,
            dsYScale9,
            dsYScale10
        };

        public enum enumYScalePosRows
        {
            srYRow1 = 0,
            srYRow2,
            srYRow3,
            srYRow4,
            srYRow5,
            srYRow6,
            srYRow7,
            srYRow8,
            srYRow9,
            srYRow10
        };

        public enum enumYScalePosColumn
        {
            scYColumn1 = 0,
            scYColumn2,
            scYColumn3,
            scYColumn4,
            scYColumn5,
            scYColumn6,
            scYColumn7,
            scYColumn8,
            scYColumn9,
            scYColumn10
        };

        protected internal override bool IsSupportedType(enumScaleTypes type)
		{
			// Every type except tsTime is allowed on a Y scale.
			return type != enumScaleTypes.tsTime;
		}

        protected internal override CScaleAuxLine CreateAuxLine(enumAuxLineTyp type)
		{
			// Grid requests get the grid variant; any other type gets the classic Y aux line.
			switch (type)
			{
			    case enumAuxLineTyp.tlClassic:
                    return new CYScaleAuxLine(type);
                case enumAuxLineTyp.tlGrid:
                    return new CYScaleAuxLineGrid(type);
                default:
                    return new CYScaleAuxLine(type);
			}
		}

        internal CTrendYScale(Int16 instId) : base(instId)
        {
        }

        internal void Dispose()
        {
        }

        internal override void ScaleChanged()
        {
            YScaleChanged();
        }

        internal override void ScCurRangeChanged(CVariantValueRange range)
        {
            // Changed and changing share YScCurRangeChange; the eFSType tag tells them apart.
            var data = new CVariantData(Enums.eFSType.YScaleCurrentRangeChanged, range);
            YScCurRangeChange(data);
        }

        internal override void ScCurRangeChanging(CVariantValueRange range)
        {
            var data = new CVariantData(Enums.eFSType.YScaleCurrentRangeChanging, range);
            YScCurRangeChange(data);
        }

        internal override void ScalePosChanged()
        {
            YScalePosChanged();
        }

		internal bool IsDockingScale(CTrendScale scale, CTrendScaleGroups matrix)
		{
            // A scale docks if the base rule accepts it, or if it is shared and its own position
            // is one that this Y scale accepts, as checked by IsValidPosition.
            if (base.IsDockingScale(scale, matrix))
            {
                return true;
            }

            CScalePosition position = scale.GetPosition();

            return (scale.GetShared() && IsValidPosition(position, matrix));
		}

        internal override bool IsValidPosition(CScalePosition position, CTrendScaleGroups groups)
        {
		    if (position.IsVertical())
		    {
			    return true;
		    }

            // A horizontal position is valid only while XY scaling is both enabled and usable.
            return (GetXYScaleEnabled() && GetXYUsable());
        }
 
        internal override void ResetState()
        {
		    enumScaleTypes type = GetTypeScale();

            // As on the X scale, the type value indexes gYBasicTable, and initialisation is
            // flagged only after the range and all three grids are set.
            m_Range.SetDefault(gYBasicTable[(int)type].initRange.Clone(), gYBasicTable[(int)type].range.Clone());
			SetMainGrid(gYBasicTable[(int)type].mainGrid);
			SetSecGrid(gYBasicTable[(int)type].secGrid);
			SetDivGrid(gYBasicTable[(int)type].divGrid);

			SetIsInit(true);
        }

        internal override CScaleProjection CreateProjection()
        {
            // The projection follows the current orientation, so a Y scale on a horizontal
            // position projects like an X scale.
            if (GetPosition().IsHorizontal())
            {
                return new CXScaleProjection();
            }
            else
            {
                return new CYScaleProjection();
            }
        }

        internal override CTrendScale.eClass GetScClass()
        {
            return (CTrendScale.eClass.yScale);
        }
    }
}

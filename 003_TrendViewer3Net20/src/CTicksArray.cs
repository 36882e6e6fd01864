using System.Collections.Generic;
using System.Drawing;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    /// <summary>Represents all ticks.</summary>
    public class CTicksArray:List<CTicksArray>
    {
        /// <summary>Describes the kind of tick.</summary>
        internal enum eTickID
        {
            idInvalid = -1,
            idDiv = 0,
            idSec = 1,
            idMain = 2
        }
        private short m_TickID;
        private int m_Height;
        private double m_Value;
        private Point m_Point=Point.Empty;

        internal CTicksArray():base(10){}

        /// <summary>Constructor, used to create an instance of this class.</summary>
        internal CTicksArray(int x, int y, short id, int height, double value):base(10)
        {
            this.m_Point.X = x;
            this.m_Point.Y = y;
            this.m_TickID = id;
            this.m_Height = height;
            this.m_Value = value;
        }
        /// <summary>Frees objects.</summary>
        internal void Dispose()
        {
        }

        /// <summary>Gets the start point for drawing.</summary>
        internal Point GetPoint()
        {
            return this.m_Point;
        }
        /// <summary>Sets the start point for drawing.</summary>
        internal void SetPoint(Point value)
        {
            this.m_Point = value;
        }

        /// <summary>Gets the tick ID.</summary>
        internal short GetTickID()
        {
            return this.m_TickID;
        }
        /// <summary>Sets the tick ID.</summary>
        internal void SetTickID(short value)
        {
            this.m_TickID = value;
        }

        /// <summary>Gets the height of this tick.</summary>
        internal int GetTickHeight()
        {
            return this.m_Height;
        }
        /// <summary>Sets the tick height.</summary>
        internal void SetTickHeight(int value)
        {
            this.m_Height = value;
        }

        /// <summary>Gets the double value of this tick.</summary>
        internal double GetValue()
        {
            return this.m_Value;
        }
        /// <summary>Sets the double value of this tick.</summary>
        internal void SetValue(double value)
        {
            this.m_Value = value;
        }
    }
}

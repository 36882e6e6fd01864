using System;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;

using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;

namespace TrendViewer3.Net20
{
	public class CScalePosition : CTrendSubObiator
	{
		//6.2.4.1 Class Attributes
		public enum eScaleGroup : int
		{
			sgInvalid = -1,
			sgFirst = 0,
			sgTop = 0,
			sgBottom = 1,
			sgLeft = 2,
			sgRight = 3,
			sgLast = 4,
			scgDef = sgBottom
		}

		internal enum eScaleSpace { scsXAxis }

		eScaleGroup m_Group = eScaleGroup.sgInvalid;
		short m_Row;
		short m_Col;
		double m_Size = 100;
		double m_Offset;
		short m_Shift;
		double m_PercSize;
		internal enum eColPos : int
		{
			cpMid = 0,
			cpTop = 1,
			cpBottom = 2
		}

		short m_PosInCol = 3;
		enumStripChartsStyle m_StripCharts = enumStripChartsStyle.scNoStripCharts;
		internal static double m_MinSize; //minimum size of a single scale in %
		//6.2.4.2 Extended Construction
		internal CScalePosition ( ) : base (null)
		{
			m_Group = eScaleGroup.sgInvalid;
			m_Row = 0;
			m_Col = 0;
			m_Size = 100;
			m_Offset = 0;
			m_PosInCol = 3;
			Restore();
		}

		internal CScalePosition ( eScaleGroup group, short row, short col ) : base (null)
		{
			m_Group = group;
			m_Row = row;
			m_Col = col;
			m_Size = 100;
			m_Offset = 0;
			m_PosInCol = 3;
			m_StripCharts = enumStripChartsStyle.scNoStripCharts;
			Restore();
		}

		//6.2.4.4 Extended Operations
		internal double AddSize ( double size )
		{
			double oldSize = System.Math.Max(System.Convert.ToDouble(m_Size + size), m_MinSize);
			if (oldSize > 100)
            {
				return 0;
			}
			double newSize = oldSize - m_Size;
			m_Size = oldSize;
			return newSize;
		}

		internal double Inflate ( double size )
		{
			return AddSize(size);
		}

		internal double Deflate ( double size )
		{
			return -AddSize(-size);
		}	

		// Setzt die Anzeigepositionswerte
		internal void SetViewParameter ( double offset, double percSize, short shift )
		{
			m_Offset = offset;
			m_PercSize = percSize;
			m_Shift = shift;					// Verschiebung der virtuellen Startposition
		}

		// Skalenbereiche, die nicht angezeigt werden sollen, werden sichtbar gemacht und ausserhalb des 
		// Bereichs plaziert. Sie nehmen so auch am Mausabtastensystem teil
		internal void SetViewInvisible ( )
		{
			SetViewParameter(0, -1, 0);
		}

		// Prueft, ob die Position gueltig ist
		internal bool IsValid ( )
		{
			return m_Group >= eScaleGroup.sgFirst && m_Group < eScaleGroup.sgLast && m_Col >= 0 && m_Row >= 0;
		}
		
		// Prueft, ob beide Positionen in der selben Gruppe sind
		internal bool IsSameGroup ( CScalePosition position )
		{
			return (bool)(position.m_Group == m_Group);
		}
		
		// Prueft, ob beide Positionen in der selben Spalte sind
		internal bool IsSameCol ( CScalePosition position )
		{
			return position.m_Group == m_Group && position.m_Col == m_Col;
		}
		
		// Prueft, ob beide Positionen in der selben Spalte bzw Zeile sind
		internal bool IsSameVertCol ( CScalePosition position )
		{
			return IsVertical() && IsSameCol(position);
		}
		
		// Prueft, ob beide Positionen in der selben Zeile sind
		internal bool IsSameRow ( CScalePosition position )
		{
			return position.m_Group == m_Group && position.m_Row == m_Row;
		}
		
		// Prueft, ob beide Positionen in der selben Spalte bzw Zeile sind
		internal bool IsSameHorizRow ( CScalePosition position )
		{
			return IsHorizontal() && IsSameRow(position);
		}
		
		// Prueft, ob Position rechts von Position ist
		internal bool IsRightCol ( CScalePosition position )
		{
			return position.m_Group == m_Group && position.m_Col < m_Col;
		}

		// Prueft, ob Position unter Position ist
		internal bool IsBottomRow ( CScalePosition position )
		{
			return position.m_Group == m_Group && position.m_Row < m_Row;
		}

		// Prueft, ob die Position in einer vertikalen Skalenlage ist bzw vertikal liegen soll
		internal bool IsVertical ( )
		{
			return IsVertical(m_Group);
		}
		
		// Prueft, ob die Position in einer horizontalen Skalenlage ist bzw horizontal liegen soll
		internal bool IsHorizontal ( )
		{
			return IsHorizontal(m_Group);
		}
		
		// Prueft, ob die Position in einer vertikalen Skalenlage ist bzw vertikal liegen soll
		internal static bool IsVertical ( eScaleGroup group )
		{
			return group == eScaleGroup.sgLeft || group == eScaleGroup.sgRight;
		}
		
		// Prueft, ob die Position in einer horizontalen Skalenlage ist bzw horizontal liegen soll
		internal static bool IsHorizontal ( eScaleGroup group )
		{
			return group == eScaleGroup.sgTop || group == eScaleGroup.sgBottom;
		}
		
		// Setzt den Offset und die Groeße der Anzeigeposition zurück
		internal void Restore ( )
		{
			m_Offset = 0;
			m_PercSize = 0;
			m_Shift = 0;				
		}

		// Setzt diese Skalenposition als einzig Sichtbare. Dazu wird die Richtungskomponente auf Null und die
		// Groesse auf 100 gesetzt.
		internal void SetTotal ( )
		{
			if ( IsVertical( ) )
				m_Row = 0;
			else
				m_Col = 0;
			m_Size = 100;
		}
		
		// Schiebt diese Skalenposition um eine Position in der Spalte nach links. Die Spaltenzahl muss dabei 
		// positiv bleiben.
		internal void ShiftLeft ( )
		{
			if(m_Col > 0)
				m_Col--;
		}
		
		// Schiebt diese Skalenposition um eine Position in der Spalte nach rechts.
		internal void ShiftRight ( )
		{
			m_Col++;
		}
		
		// Schiebt diese Skalenposition um eine Position in der Zeile nach oben. Die Spaltenzahl muss dabei 
		// positiv bleiben.
		internal void ShiftTop ( )
		{
			if(m_Row > 0)
				m_Row--;
		}
		
		// Schiebt diese Skalenposition um eine Position in der Zeile nach unten.
		internal void ShiftBottom ( )
		{
			m_Row++;
		}

		// Liefert den StripCharts-Stil
		internal enumStripChartsStyle GetStripCharts ( )
		{
			return m_StripCharts;
		}

		// Liefert, ob eine Skale mit StripChart gezeichnet werden muss
		internal bool IsDrawStripCharts ( )
		{
			return (m_StripCharts == enumStripChartsStyle.scLeftSide && m_Group == eScaleGroup.sgLeft) ||
				(m_StripCharts == enumStripChartsStyle.scRigthSide && m_Group == eScaleGroup.sgRight) ||
				m_StripCharts == enumStripChartsStyle.scBothSides;
		}

		// Liefert die sichtbare Skalenposition aus den realen Werte und der Verschiebung
		internal void GetViewPosition ( ref eScaleGroup group, ref short row, ref short col )
		{
            group = m_Group;
            if (IsHorizontal(group))
            {
                row = (short)(m_Row - m_Shift);
                col = m_Col;
            }
            else
            {
                row = m_Row;
                col = (short)(m_Col - m_Shift);
            }
		}

		// Liefert den virtuellen Offset
		internal double GetViewOffset ( )
		{
			return m_Offset;
		}
		
		// Liefert die virtuelle Groesse. Sie wird intern berechnet
		internal double GetViewSize ( )
		{
			double size = m_PercSize == (double)0 ? m_Size : m_Size * (1 + 1 / m_PercSize);
			return size;
		}
		
		// Setzt die virtuelle Groesse. Sie wird intern berechnet
		internal void SetViewSize ( double size )
		{
			//Normalgroeße entspricht Virtueller
			if ( size == m_Size )
			{
				m_PercSize = 0;
				return;
			}
			m_PercSize = m_Size / (size - m_Size);
		}

		// Liefert den Skalenteilungsabstand bei mehreren Skalen in einer Skalengruppe
		internal short GetPosInCol ( )
		{
			return m_PosInCol;
		}
		
		// Setzt den Skalenteilungsabstand bei mehreren Skalen in einer Skalengruppe
		internal void SetPosInCol ( short value )
		{
			m_PosInCol = value;
		}

		// Aendert die Skalenposition
		internal void SetPosition ( CScalePosition position )
		{
			m_Group = position.m_Group;
			m_Row = position.m_Row;
			m_Col = position.m_Col;
			m_Size = position.m_Size;
		}
		
		// Aendert den Stripcharts-Stil
		internal void SetStripCharts ( enumStripChartsStyle style )
		{
			m_StripCharts = style;
		}
		
		// Angewendet auf eine Kopie wird die Skale verschoben bzw vergroeßert
		internal void Apply ( eScaleGroup group, short row, short col, double size, short[] scalelist, bool forcedSize )
		{
			CScalePosition position = new CScalePosition(group, row, col);
			position.SetSize(size);
			position.SetStripCharts(GetStripCharts());
			position.ForcedSize = forcedSize;
			position.ScaleList = scalelist;
			//Identitaet und keine Groessen-Aenderung
			if (this == position && m_Size == size)
				return;
			Register(position);
			CMoveScaleData pData = new CMoveScaleData( position );
			SetPosition(position);
			MoveScale(pData);
			ScalePosChanged();
		}

		internal bool m_ForcedSize;
		internal bool ForcedSize
		{
			get
			{
				return m_ForcedSize;
			}
			set
			{
				m_ForcedSize = value;
			}

		}
		internal short[] m_ScaleList;
		internal short[] ScaleList
		{
			get
			{
				return m_ScaleList;
			}
			set
			{
				m_ScaleList = value;
			}

		}

        // Gibt die Skalenposition aus den realen Werten
        public void GetPosition(ref eScaleGroup group, ref short row, ref short col)
        {
            group = m_Group;
            row = m_Row;
            col = m_Col;
        }

        // Gibt die Skalengruppe bzw die Richtung der Skale
        public eScaleGroup GetGroup()
        {
            return m_Group;
        }

        // Gibt die Skalenposition in der Zeile
        public short GetRow()
        {
            return m_Row;
        }

        // Gibt die Skalenposition in der Spalte
        public short GetCol()
        {
            return m_Col;
        }

        // Gibt die Skalengroeße als Bereich zwischen 1 und 100
        public double GetSize()
        {
            return m_Size;
        }

        // Setzt die Skalenposition mittels der realen Werte
        public void SetPosition(eScaleGroup group, short row, short col)
        {
            m_Group = group;
            m_Row = row;
            m_Col = col;
        }

        // Setzt die Skalengruppe bzw die Richtung der Skale
        public void SetGroup(eScaleGroup group)
        {
            m_Group = group;
        }

        // Setzt die Skalenposition in der Zeile
        public void SetRow(short row)
        {
            m_Row = row;
        }

        // Setzt die Skalenposition in der Spalte
        public void SetCol(short col)
        {
            m_Col = col;
        }

        // Setzt die Skalengroeße als Bereich zwischen 1 und 100
        public void SetSize(double size)
        {
            m_Size = size;
        }

        // Liefert eine Kopie dieses Position
        public CScalePosition GetClone()
        {
            return (CScalePosition)MemberwiseClone();
        }

	}

    // for internal use only
	internal class CMoveScaleData : CEventData
	{
		//6.2.4.1 Class Attributes
		CScalePosition m_Position = new CScalePosition();

		//6.2.4.2 Extended Construction
		CMoveScaleData ( ) : base( 20 )
		{
		}

		internal CMoveScaleData ( CScalePosition position ) : base( 20 )
		{
			m_Position = position;
		}

		//6.2.4.4 Extended Operations
		internal CScalePosition GetPosition()
		{
			return m_Position;
		}
	}

}

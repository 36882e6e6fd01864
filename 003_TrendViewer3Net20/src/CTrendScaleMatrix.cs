using LANTAVIA.Libraries;

namespace TrendViewer3.Net20
{
	//folgende struktur stellt die anordnung der positionen der Scales innerhalb einer der vier gruppen dar
	//matrix[Spalte][Zeile] == skalenzeiger
	//Die größe ist begrenzt auf 32 spalten und 10 zeilen. 32 bit, 10bit = 320 bit
	//wobei die Grenzen der spalten oder zeilen nirgendwo abgespeichert werden. Sie ergeben sich
	//aus der Kombination mit den möglichen scalePos in einer der vier Gruppen (cScaleGroup[cScaleGroupPositions]
	//und werden berechnet
	internal class CTrendScaleMatrix : LANTAVIA.Libraries.CTBitmatrix<short, ulong>
	{
        internal const int MAX_SCALE_COLS = 32;
        internal const int MAX_SCALE_ROWS = 10;

        internal CTrendScaleMatrix()
        {
        }

        internal CTrendScaleMatrix(CTrendScaleMatrix matrix)
        {
            m_Cols = matrix.m_Cols.Clone();
            for (int index = 0; index < MAX_SCALE_COLS; index++)
                m_pColRows[index] = matrix.m_pColRows[index].Clone();
        }

		internal int GetRowCount(CScalePosition.eScaleSpace space)
		{
			return GetRowCount();
		}

		internal CTrendScaleMatrix Clone()
		{
			return new CTrendScaleMatrix(this);
		}

		internal bool IsValid(int maxRows, int maxCols)
		{

            int colCount = m_Cols.SequenceOf(1);
			//es ist eine sequenz von mindestens 1 und höchstens maxCols spalten in einer gruppe vorhanden
			if ((colCount == -1) | (colCount > maxCols))
				return false ;

			for (int i = 0; i < colCount; i++)
			{
				if (!m_Cols.IsSet(i))  //fehlende scaleSpalten sind möglich
					return true ;

				int _rowCount = m_pColRows[i].SequenceOf(1);
				if ((_rowCount == -1) | (_rowCount > maxRows))
					return false;
			}

			//eine Unzulässige Matrix kann durch diese Prüfung nicht erkannt werden:
			//keine spalten, keine Zeilen, mehrere nicht zusammenhängende
            //
            //also eine leere Matrix ist zulässig !!!!

            return true;
        }

    }

	//hier werden die skalenbereiche definiert,
	//matrix ist die position der schalen in der jeweiligen gruppe
	// 
	//left and top Scales grow with smaller Column and Row indexes
	//right and bottom Scales grow with bigger Column and Row indexes
	
	//the values of row idexes are in the cross-column direction
	//the values of Column indexes are in the cross-row direction

	//left and right Scales have to be set positive row indexes
	//top and bottom Scales have to be set with negative column indexes
	//so the cross-row complete downtop axis has to be mirrored at the side-window-midth for left and right CScalePosition
	//and neccessary for the top and bottom CScalePosition
	//(see Shape ORIENTATION in MS VISIO)
	//
	//you cant set -row for left and right in principle because the default is all index values are >=0
	//but this is no sample, it is so, its a back calc, when to curves does the above effect (right and bottom)

	internal class CTrendScaleGroups
	{

		internal CTrendScaleGroups()
		{
        }

        private CTrendScaleMatrix[] m_Matrix = new CTrendScaleMatrix[4];

        internal void SetMatrix(CScalePosition.eScaleGroup group, CTrendScaleMatrix matrix)
		{
			m_Matrix[(int)(group)]  = matrix.Clone();
		}

		internal bool IsInnerCol(CScalePosition position)
		{
			if (!position.IsVertical())
				return false;

            int pos = (int)position.GetGroup();
            int col = position.GetCol();
			
			if (pos == (int)CScalePosition.eScaleGroup.sgLeft)
			{
				return (col == (m_Matrix[pos].GetColCount() - 1));
            }

			return (col == m_Matrix[pos].GetFirstCol());
		}

		internal bool IsInnerRow(CScalePosition position)
		{
			if (!position.IsHorizontal())
				return false;

            int pos = (int)position.GetGroup();
            int row = position.GetRow();

            if (pos == (int)CScalePosition.eScaleGroup.sgTop)
			{
                return (row == m_Matrix[pos].GetRowCount(0) - 1);
			}

			return (row == m_Matrix[pos].GetFirstRow());
        }

		internal bool IsInner(CScalePosition position)
		{
			if (position.IsHorizontal())
				return IsInnerRow(position);

			return IsInnerCol(position);
        }

		internal int GetColScaleCount(CScalePosition position)
		{
			return m_Matrix[(int)position.GetGroup ()].GetRowCount(position.GetCol());
		}

		internal int GetRowScaleCount(CScalePosition position)
		{
			return m_Matrix[(int)position.GetGroup ()].GetColCount(position.GetRow());
		}

		internal int GetGroupColCount(CScalePosition position)
		{
			return m_Matrix[(int)position.GetGroup ()].GetColCount();
		}
		internal int GetGroupRowCount(CScalePosition position)
		{
			return m_Matrix[(int)position.GetGroup()].GetRowCount();
		}

		internal int GetTopRowCount()
		{
			return m_Matrix[(int)CScalePosition.eScaleGroup.sgTop].GetRowCount();
		}
		internal int GetBottomRowCount()
		{
            return m_Matrix[(int)CScalePosition.eScaleGroup.sgBottom].GetRowCount();
        }

        internal int GetLeftColCount()
		{
			return m_Matrix[(int)CScalePosition.eScaleGroup.sgLeft].GetColCount();
        }
        internal int GetRightColCount()
		{
            return m_Matrix[(int)CScalePosition.eScaleGroup.sgRight].GetColCount();
        }

    }
}

/*
 * Holds every trend scale of a chart and lays them out in a grid of groups, rows and columns whose
 * sizes add up to 100. The first cMaxXScales entries are x scales and the rest are y scales.
 * MoveScale, MoveSizedScale, ChangeScaleSize and SetXYScale first shift neighbouring scales with
 * ShiftLeft, ShiftTop, ShiftRight, ShiftBottom, Inflate, Deflate or AddSize, then call
 * ArrangeGroup. ArrangeGroup rejects two scales in one cell, stores the configured matrix in
 * m_ConfGroups, computes view positions and stores the matrix with empty rows or columns cleared
 * in m_ViewGroups. Both matrices change only there, so insert, delete and move steps count rows
 * and columns from the last arrange, while IsInnerScale, GetArrangement and DragHitTest read the
 * view matrix. Drawing order comes from a separate priority list that ClearPriority fills and
 * PriorityChanged reorders.
 */
using System;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
	internal class CTrendScaleList : CTrendObiatorList
	{
		#region constants
		/// <summary>
		/// Number of x-scale slots at the front of the list; GetXScaleCount returns this constant
		/// whatever the list holds, and GetYScale offsets y indices by it.
		/// </summary>
		internal const int	cMaxXScales		= 2;
		internal const int	cMaxYScales		= 512;
		/// <summary>
		/// Upper bound of 2 + 512 = 514 scales; it sizes the slot array in GetSortScaleList.
		/// </summary>
		internal const int	cMaxScales		= cMaxYScales + cMaxXScales;
		internal const int	MAX_X_COLS		= 1;
		#endregion

		#region private members
		/// <summary>
		/// Scales in drawing order; rebuilt by ClearPriority, reordered by PriorityChanged and read
		/// by Draw and DrawAuxLines.
		/// </summary>
		private CTrendScalePrioList m_TrendScalePriorityList = new CTrendScalePrioList(cMaxXScales);
		/// <summary>
		/// Matrix per group as validated by the last ArrangeGroup, before empty rows or columns are
		/// reset.
		/// </summary>
		private CTrendScaleGroups	m_ConfGroups = new CTrendScaleGroups();
		/// <summary>
		/// Matrix per group after ArrangeGroup has cleared rows or columns that hold no active
		/// scale.
		/// </summary>
		private CTrendScaleGroups	m_ViewGroups = new CTrendScaleGroups();
		/// <summary>
		/// XY scale slots; GetXYScale reads slot 0 whatever index it is given.
		/// </summary>
		private CTrendXYScale[] m_XYScale = new CTrendXYScale[cMaxXScales];
		#endregion

		#region private methods
		/// <summary>
		/// The four GetConf helpers read m_ConfGroups, so their counts reflect the last
		/// ArrangeGroup and not any shifts made since.
		/// </summary>
		private int GetConfColScaleCount(CScalePosition position)
		{
			return m_ConfGroups.GetColScaleCount(position);
		}
		private int GetConfRowScaleCount(CScalePosition position)
		{
			return m_ConfGroups.GetRowScaleCount(position);
		}
		private int GetConfGroupColCount(CScalePosition position)
		{
			return m_ConfGroups.GetGroupColCount(position);
		}
		private int GetConfGroupRowCount(CScalePosition position)
		{
			return m_ConfGroups.GetGroupRowCount(position);
		}
		/// <summary>
		/// Closes the gap left when delScale leaves its vertical column. If it was the column's
		/// only scale, every other scale of its group in a higher column moves one column left, and
		/// true tells the caller to correct a destination further right. Otherwise scales below it
		/// move up one row and a neighbour takes its size: the row above, or row 1 when row 0 is
		/// removed. Example: deleting row 0 of sizes 40 and 60 passes 40 to Inflate on the old row
		/// 1, which then shifts to row 0.
		/// </summary>
		private bool DeleteScaleInCol(CTrendScale delScale)
		{
			CTrendScale pCloseScale = null;
			bool bIsShiftLeft = false;
			CScalePosition delPos = delScale.GetPosition();
			// Counted before any shift, so a count of 1 means the whole column disappears.
			int oldColCount = GetConfColScaleCount(delPos);
			short delRow = delPos.GetRow();
			// The neighbour is chosen by its old row number; it may itself be shifted up in the
			// same pass.
			short closeRow = (delRow == 0) ? (short)1 : (short)(delRow - 1);
		
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition scalePos = pScale.GetPosition();
				CScalePosition.eScaleGroup group = CScalePosition.eScaleGroup.sgInvalid;
				short row = 0;
				short col = 0;
		
				if (pScale != delScale)
				{
					scalePos.GetPosition(ref group, ref row, ref col);
					if ( oldColCount == 1 )
					{
						if ( (delPos.IsSameGroup(scalePos)) && (col > delPos.GetCol()) )
						{
							pScale.ShiftLeft();
							bIsShiftLeft = true;
						}
					}
					else
					if ( delPos.IsSameCol(scalePos) )
					{
						if ( row == closeRow )
						{
							pCloseScale = pScale;
						}
						if ( row > delRow )
						{
							pScale.ShiftTop();
						}
					}
				}
			}
		
			if ( pCloseScale != null )
			{
				pCloseScale.Inflate(delPos.GetSize());
			}

			return bIsShiftLeft;
		}
		/// <summary>
		/// Mirror of DeleteScaleInCol for horizontal rows. If delScale was alone in its row, later
		/// rows of the group move up and true is returned. Otherwise scales to its right move left,
		/// and the column to its left (or column 1 when column 0 is removed) is passed its size
		/// through Inflate.
		/// </summary>
		private bool DeleteScaleInRow(CTrendScale delScale)
		{
			CTrendScale pCloseScale = null;
			bool bIsShiftTop = false;
			CScalePosition delPos = delScale.GetPosition();
			int oldRowCount = GetConfRowScaleCount(delPos);
			short delCol = delPos.GetCol();
			short closeCol = (delCol == 0) ? (short)1 : (short)(delCol - 1);
		
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition scalePos = pScale.GetPosition();
				CScalePosition.eScaleGroup group = CScalePosition.eScaleGroup.sgInvalid;
				short row = 0;
				short col = 0;
		
				if ( pScale != delScale )
				{
					scalePos.GetPosition(ref group, ref row, ref col);
					if ( oldRowCount == 1 )
					{
						if ( (delPos.IsSameGroup(scalePos)) && (row > delPos.GetRow()) )
						{
							pScale.ShiftTop();
							bIsShiftTop = true;
						}
					}
					else
					if ( delPos.IsSameRow(scalePos) )
					{
						if ( col == closeCol )
						{
							pCloseScale = pScale;
						}
						if ( col > delCol )
						{
							pScale.ShiftLeft();
						}
					}
				}
			}
		
			if ( pCloseScale != null )
			{
				pCloseScale.Inflate(delPos.GetSize());
			}

			return bIsShiftTop;
		}
		/// <summary>
		/// Makes room for pSrcScale in an occupied y column by splitting one neighbour. A requested
		/// row below the scale count becomes inflRow when insertTop is set, or inflRow + 1
		/// otherwise; a row above the count becomes the count, which appends. Scales at or after
		/// that row shift down, the scale at inflRow is deflated by half its size, and insPosition
		/// receives that half. Example: with three scales, row 1 and insertTop false give row 2;
		/// the old row 2 moves to 3, and a size-30 scale at row 1 passes 15 to Deflate while the
		/// new entry gets 15.
		/// </summary>
		private bool InsertScaleInCol(CTrendScale pSrcScale, ref CScalePosition insPosition, 
										bool insertTop, bool bIsShiftLeft)
		{
			CScalePosition	orgInsPos = insPosition.GetClone();
			CScalePosition.eScaleGroup group = CScalePosition.eScaleGroup.sgInvalid;
			short row = 0;
			short col = 0;
			short inflRow;

			// bIsShiftLeft means MoveScale already moved insPosition one column left after the
			// source column vanished; m_ConfGroups still holds the old layout, so the count is
			// read at the original column.
			if ( bIsShiftLeft )
			{
				orgInsPos.SetCol((short)(insPosition.GetCol() + 1));
			}

			int colCount = GetConfColScaleCount(orgInsPos);
			
			insPosition.GetPosition(ref group, ref row, ref col);
			// Clamp to the last existing row: a row at or past the count splits the bottom scale.
			inflRow = (row >= colCount) ? (short)(colCount - 1) : row;

			if ( row < colCount )
			{
				row = insertTop ? inflRow : (short)(inflRow + 1);
			}
			else if ( row > colCount )
			{
				row = (short)colCount;
			}

			CTrendScale pInfScale = null;
			CScalePosition pScalePosition = null;

			for ( int n = 0; n < GetCount(); n++ )
			{
				CTrendScale pScale = GetScale(n);

				if ( pSrcScale != pScale)
				{
					pScalePosition = pScale.GetPosition();
			
					if ( insPosition.IsSameCol(pScalePosition) )
					{
						CScalePosition.eScaleGroup tmpGroup = CScalePosition.eScaleGroup.sgInvalid;
						short tmpRow = 0;
						short tmpCol = 0;
						pScalePosition.GetPosition(ref tmpGroup, ref tmpRow, ref tmpCol);
						if ( tmpRow == inflRow )
						{
							pInfScale = pScale;
						}
						if ( tmpRow >= row )
						{
							pScale.ShiftBottom();
						}
					}
				}
			}
	
			// No scale sits at the row to split, so the insert is refused.
			if ( pInfScale == null )
			{
				return false;
			}
	
			pScalePosition = pInfScale.GetPosition();
			double size = pScalePosition.GetSize() / 2;

			pInfScale.Deflate(size);
			insPosition.SetRow(row);
			insPosition.SetSize(size);

			return true;
		}
		/// <summary>
		/// Every scale of the insert group whose row is at or after the target row moves one row
		/// toward the bottom, freeing the target row; always returns true.
		/// </summary>
		private bool InsertScaleInRow(CTrendScale pSrcScale, ref CScalePosition insPosition, 
										bool insertLeft)
		{
			short row = insPosition.GetRow();

			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition pScalePosition = pScale.GetPosition();

				if ( insPosition.IsSameGroup(pScalePosition) )
				{
					CScalePosition.eScaleGroup tmpGroup = CScalePosition.eScaleGroup.sgInvalid;
					short tmpRow = 0;
					short tmpCol = 0;
					pScalePosition.GetPosition(ref tmpGroup, ref tmpRow, ref tmpCol);
					if ( row <= tmpRow )
					{
						pScale.ShiftBottom();
					}
				}
			}
	
			return true;
		}
		/// <summary>
		/// Opens a new column: every scale of the group at or right of the target column moves one
		/// column right. Always returns true.
		/// </summary>
		private bool InsertScaleBetweenCols(ref CScalePosition insPosition)
		{
			short col = insPosition.GetCol();

			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition pScalePosition = pScale.GetPosition();

				if ( insPosition.IsSameGroup(pScalePosition) )
				{
					CScalePosition.eScaleGroup tmpGroup = CScalePosition.eScaleGroup.sgInvalid;
					short tmpRow = 0;
					short tmpCol = 0;
					pScalePosition.GetPosition(ref tmpGroup, ref tmpRow, ref tmpCol);
					if ( col <= tmpCol )
					{
						pScale.ShiftRight();
					}
				}
			}
	
			return true;
		}
		/// <summary>
		/// Opens a new row in the group the same way, shifting rows at or after the target toward
		/// the bottom. Always returns true.
		/// </summary>
		private bool InsertScaleBetweenRows(ref CScalePosition insPosition)
		{
			short row = insPosition.GetRow();

			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition pScalePosition = pScale.GetPosition();

				if ( insPosition.IsSameGroup(pScalePosition) )
				{
					CScalePosition.eScaleGroup tmpGroup = CScalePosition.eScaleGroup.sgInvalid;
					short tmpRow = 0;
					short tmpCol = 0;
					pScalePosition.GetPosition(ref tmpGroup, ref tmpRow, ref tmpCol);
					if ( row <= tmpRow )
					{
						pScale.ShiftBottom();
					}
				}
			}
	
			return true;
		}
		/// <summary>
		/// Reorders one column by shifting only the scales between the source and target rows.
		/// Moving up from row 3 to row 1 shifts rows 1 and 2 down; moving down from 1 to 3 shifts
		/// rows 2 and 3 up. The source is skipped by reference and keeps its row until the caller
		/// sets dstPosition. Returns false when the rows are equal.
		/// </summary>
		private bool MoveScaleInCol(CScalePosition srcPosition, CScalePosition dstPosition)
		{
			short srcRow = srcPosition.GetRow();
			short dstRow = dstPosition.GetRow();

			if ( dstRow == srcRow )
			{
				return false;
			}

			for ( int n = 0; n < GetCount(); n++ )
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition position = pScale.GetPosition();
	
				if (( position != srcPosition ) && (dstPosition.IsSameCol(position)) )
				{
					short row = position.GetRow();
					if ( dstRow < srcRow )
					{
						if ( row >= dstRow && row < srcRow )
						{
							pScale.ShiftBottom();
						}
					}
					else
					{
						if ( row > srcRow && row <= dstRow )
						{
							pScale.ShiftTop();
						}
					}
				}
			}

			return true;
		}

		/// <summary>
		/// Column-wise counterpart of MoveScaleInCol for horizontal rows. It also refuses a target
		/// whose row is not below the column scale count in m_ConfGroups.
		/// </summary>
		private bool MoveScaleInRow(CScalePosition srcPosition, CScalePosition dstPosition)
		{
			short srcCol = srcPosition.GetCol();
			short dstCol = dstPosition.GetCol();

			if ( dstCol == srcCol )
			{
				return false;
			}
	
			int dstRowCount = GetConfColScaleCount(dstPosition);
			if ( dstPosition.GetRow() >= dstRowCount )
			{
				return false;
			}

			for ( int n = 0; n < GetCount(); n++ )
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition position = pScale.GetPosition();
	
				if (( position != srcPosition ) && (dstPosition.IsSameRow(position)) )
				{
					short col = position.GetCol();
					if ( dstCol < srcCol )
					{
						if ( col >= dstCol && col < srcCol )
						{
							pScale.ShiftRight();
						}
					}
					else
					{
						if ( col > srcCol && col <= dstCol )
						{
							pScale.ShiftLeft();
						}
					}
				}
			}

			return true;
		}

		/// <summary>
		/// Calls ValidateType on each scale; Update runs it.
		/// </summary>
		private void	ValidateType()
		{
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				pScale.ValidateType();
			}
		}
		/// <summary>
		/// Marks each scale of the group in matrix and fails on the first cell used twice. The
		/// filled matrix is then checked with IsValid, using limits of 3 by 1 for horizontal
		/// groups, or the current y-scale count in both directions for vertical groups. The caller
		/// keeps the filled matrix.
		/// </summary>
		private bool ValidateGroup(CScalePosition.eScaleGroup group, ref CTrendScaleMatrix matrix)
		{
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition position = pScale.GetPosition();
				CScalePosition.eScaleGroup tmpGroup = CScalePosition.eScaleGroup.sgInvalid;
				short row = 0;
				short col = 0;

				position.GetPosition(ref tmpGroup, ref row, ref col);
				if ( tmpGroup == group )
				{
					if (matrix.IsSet(row, col))
					{
						return false;
					}
					matrix.Set(row, col);
				}
			}

			bool res;
			if ( CScalePosition.IsHorizontal(group) )
			{	// x, x1, x2 scale
				res = matrix.IsValid(3, 1);
			}
			else
			{	// vert. matrix
				int maxRows = GetYScaleCount();
				res = matrix.IsValid(maxRows, maxRows);
			}

			return res;
		}
		/// <summary>
		/// Recomputes the view layout of one group. After validation the configured matrix is
		/// stored, then each row (horizontal) or column (vertical) is visited in order. One with an
		/// active scale is arranged with shift equal to the number of empty ones before it; an
		/// empty one raises shift and is cleared from the matrix, so later ones close up. Example:
		/// columns 0 to 2 with column 1 empty arrange column 2 with shift 1. The cleared matrix
		/// becomes the view matrix; a failed validation returns false before either matrix changes.
		/// </summary>
		private bool ArrangeGroup(CScalePosition.eScaleGroup group)
		{
			CTrendScaleMatrix matrix = new CTrendScaleMatrix();
			if ( !ValidateGroup(group, ref matrix))
			{
				return false;
			}

			m_ConfGroups.SetMatrix(group, matrix);

			CTrendScaleList scaleList = new CTrendScaleList(false);

			short shift = 0;
			bool bHorizontal = CScalePosition.IsHorizontal(group);
			int lastRowOrCol = 0;
			
			if (bHorizontal)
			{
				lastRowOrCol = matrix.GetRowCount();
			}
			else
			{
				lastRowOrCol = matrix.GetColCount();
			}

			CScalePosition srcPosition = new CScalePosition(group, 0, 0);

			for (short n = 0; n < lastRowOrCol; n++)
			{
				if (bHorizontal)
				{	// x rows
					srcPosition.SetRow(n);
					// GetSortScaleList counts only active scales, so a row holding just inactive
					// scales is treated as empty.
					if (GetSortScaleList(srcPosition, ref scaleList) > 0)
					{
						ArrangeScales(scaleList, shift);
					}
					else
					{
						shift++;
						matrix.ResetRow(n);
					}
				}
				else
				{
					srcPosition.SetCol(n);
					if (GetSortScaleList(srcPosition, ref scaleList) > 0)
					{
						ArrangeScales(scaleList, shift);
					}
					else
					{
						shift++;
						matrix.ResetCol(n);
					}

				}
				// Refreshes the end marks of the visited column once it is arranged.
				SetColPosition(ref srcPosition);
			}

			m_ViewGroups.SetMatrix(group, matrix);
			return true;
		}
		/// <summary>
		/// Lays the sorted scales of one row or column end to end in the range 0 to 100. The sizes
		/// of disabled scales are summed, and if they reach 100 nothing is set. Otherwise factor is
		/// 100 / invisible - 1, for example 3 when 25 is hidden, or 0 when nothing is hidden. Each
		/// scale starts at the running sum of earlier view sizes. The last scale's view size is
		/// then set so the total is exactly 100: starts of 0, 33.3 and 66.6 give it 33.4. Callers
		/// pass only lists with an active scale.
		/// </summary>
		private bool ArrangeScales(CTrendScaleList scaleList, short shift)
		{
			CTrendScale pScale = null;
			CScalePosition position;

			double invisible = 0.0;
			for (int n = 0; n < scaleList.GetCount(); n++)
			{
				pScale = scaleList.GetScale(n);
				if (!pScale.GetEnabled())
				{
					position = pScale.GetPosition();
					invisible += position.GetSize();
				}
			}

			if (invisible >= 100.0)
			{
				return true;		// all invisible
			}

			double factor = (invisible == 0.0) ? 0.0 : ((100.0 / invisible) - 1.0);
			pScale = scaleList.GetScale(0);
			double viewPos = 0.0;
			pScale.SetViewParameter(viewPos, factor, shift);

			for (int n = 1; n < scaleList.GetCount(); n++)
			{
				position = pScale.GetPosition();
				viewPos += position.GetViewSize();

				pScale = scaleList.GetScale(n);
				pScale.SetViewParameter(viewPos, factor, shift);
			}

			position = pScale.GetPosition();
			double sum = viewPos + position.GetViewSize();
			if (sum != 100.0)
			{
				double newSize = 100.0 - viewPos;
				pScale.SetViewSize(newSize);
			}

			return true;
		}

		/// <summary>
		/// Gives every scale of the group an equal share of its column: 100 divided by that
		/// column's row count in the freshly validated matrix, so four rows get 25 each.
		/// </summary>
		private bool ReSizeScales(CScalePosition.eScaleGroup group)
		{
			CTrendScaleMatrix	matrix = new CTrendScaleMatrix();
			if (!ValidateGroup(group, ref matrix))
			{
				return false;
			}

			for (int n = 1; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition  position = pScale.GetPosition();
				if ( position.GetGroup() == group )
				{
					short  col = position.GetCol();
					position.SetSize(100.0 / matrix.GetRowCount(col));
					pScale.SetPosition(position);
				}
			}

			return true;
		}
		/// <summary>
		/// Marks the ends of srcPosition's column, counting only enabled scales. Each gets 0 first;
		/// the topmost then gets 1, and the bottommost gets 2 ORed into the value its position
		/// reports. Because of &lt;= and &gt;=, ties go to the later scale in the list.
		/// </summary>
		private void SetColPosition(ref CScalePosition srcPosition)
		{
			short minRow = 0;
			short maxRow = 0;
			int scaleCount = 0;
			CTrendScale pMinScale = null;
			CTrendScale pMaxScale = null;
		
			for ( int n = 0; n < GetCount(); n++ )
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition pos = pScale.GetPosition();
				if ( srcPosition.IsSameCol(pos) && pScale.GetEnabled() )
				{
					CScalePosition.eScaleGroup group = CScalePosition.eScaleGroup.sgInvalid;
					short row = 0;
					short col = 0;
					pos.GetPosition(ref group, ref row, ref col);
		
					if ( scaleCount == 0 )
					{
						minRow = row;
						maxRow = row;
					}
		
					if ( row <= minRow )
					{
						minRow = row;
						pMinScale = pScale;
					}
		
					if ( row >= maxRow )
					{
						maxRow = row;
						pMaxScale = pScale;
					}
		
					pScale.SetColPosition(0);
		
					scaleCount++;
				}
			}
		
			if ( pMinScale != null )
			{
				pMinScale.SetColPosition(1);
			}
		
			if ( pMaxScale != null )
			{
				CScalePosition	maxPosition = pMaxScale.GetPosition();
		
				pMaxScale.SetColPosition((short)(maxPosition.GetPosInCol() | 2));
			}
		}
		#endregion
		#region constructors
		/// <summary>
		/// Passes deleteAll false to the base list.
		/// </summary>
		internal CTrendScaleList()
			: base(2, false)
		{
		}
		internal CTrendScaleList(bool deleteAll)
			: base(2, deleteAll)
		{
		}
		#endregion

		internal void Dispose()
		{
		}
		#region access methods
		/// <summary>
		/// Returns null for an index past the end or for an entry that fails CheckClassId.
		/// </summary>
		internal CTrendScale GetScale(int index)
		{
			if ( index >= m_ObjectList.Count )
			{
				return null;
			}

			CTrendObiator pObiator = (CTrendObiator)m_ObjectList[index];
			if ( pObiator == null || !CheckClassId(pObiator) )
			{
				return null;
			}
			else
			{
				return (CTrendScale)pObiator;
			}
		}

		internal int GetXScaleCount()
		{
			return cMaxXScales;
		}

		internal int GetYScaleCount()
		{
			return GetCount() - cMaxXScales;
		}

		/// <summary>
		/// X scales are list entries 0 and 1; GetYScale maps y index i to entry i + 2 and rejects i
		/// outside 0 to GetCount() - 3.
		/// </summary>
		internal CTrendScale GetXScale(int index)
		{
			if (index < 0 || index >= GetXScaleCount())
			{
				return null;
			}

			return GetScale(index);
		}
		internal CTrendScale GetYScale(int index)
		{
			if (index < 0 || index >= GetYScaleCount())
			{
				return null;
			}

			return GetScale(index + cMaxXScales);
		}
		internal CTrendXYScale GetXYScale(int index)
		{
			return m_XYScale[0];
		}
		internal void SetXYScale(int index, CTrendXYScale xyScale)
		{
			m_XYScale[index] = xyScale;
		}

		/// <summary>
		/// Removes up to yScales y scales from the end, so lower indices stay valid, and
		/// deregisters each from pSubiator before removing it. Example: with 5 y scales, a request
		/// for 7 removes all 5, from index 4 down to 0.
		/// </summary>
		internal void DeleteYScales(int yScales, ref CSubiator pSubiator)
		{
			int maxYScales = GetYScaleCount();
			if (yScales > maxYScales) { yScales = maxYScales; }

			for (int n = 0; n < yScales; n++)
			{
				CTrendScale pScale = GetYScale(maxYScales - 1 - n);
				pSubiator.Deregister(pScale);
				CTrendObiator pObiator = pScale;
				this.Remove(pObiator);
				pScale = null;
			}
		}
		/// <summary>
		/// Puts pScale into the XY slot, creating the slot-0 object on first use. A scale already
		/// held there is first moved back to its origin position with moveFront and moveBetween
		/// set, deactivated and told its position changed; then pScale is activated. The object is
		/// also stored at index.
		/// </summary>
		internal void SetXYScale(int index, CTrendScale pScale)
		{
			CTrendXYScale pXYScale = GetXYScale(0);
			if (pXYScale == null)
			{
				pXYScale = new CTrendXYScale();
				SetXYScale(0, pXYScale);
			}
			if (pXYScale.GetScale() != null)
			{
				CTrendScale tmpScale = pXYScale.GetScale();
				CScalePosition pos = pXYScale.GetOriginPosition();
				MoveScale(ref tmpScale, ref pos, true, true);
				pXYScale.Deactivate();
				tmpScale.ScalePosChanged();
			}
			pXYScale.Activate(pScale);
			m_XYScale[index] = pXYScale;
		}

		/// <summary>
		/// Rebuilds the drawing order as all scales in list order, each reset to priority 0.
		/// </summary>
		internal void ClearPriority()
		{
			m_TrendScalePriorityList.RemoveAll();
			int n = GetCount();
			for (int i = 0; i < n; i++)
			{
				CTrendScale pScale = GetScale(i);
				pScale.SetPriority(0);
				CTrendObiator pObiator = (CTrendObiator)pScale;
				m_TrendScalePriorityList.Add(pObiator, true);
			}
		}

		internal void CaptureScales()
		{
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				pScale.Capture();
			}
		}
		#endregion
		/// <summary>
		/// Matches on group, row and column only, and returns the first match or null.
		/// </summary>
		internal CTrendScale FindScale(CScalePosition position)
		{
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition scalePosition = pScale.GetPosition();

				if ((scalePosition.GetGroup() == position.GetGroup()) &&
				    (scalePosition.GetRow() == position.GetRow()) &&
				    (scalePosition.GetCol() == position.GetCol()))
				{
					return GetScale(n);
				}
			}
			return null;
		}

		internal bool IsInnerScale(CTrendScale scale)
		{
			return scale.IsInnerScale(m_ViewGroups);
		}
		internal bool IsValidPosition(CTrendScale scale, CScalePosition position)
		{
			return scale.IsValidPosition(position, m_ConfGroups);	
		}
		internal int GetViewColScaleCount(CScalePosition position)
		{
			return m_ViewGroups.GetColScaleCount(position);
		}
		/// <summary>
		/// Collects the scales of one x row (same row) or y column (same column) into list, ordered
		/// by placing each in a slot array indexed by its column or row. list is emptied first.
		/// Only the first count slots are copied, where count is the number of matches, and empty
		/// slots are skipped. The return value is the number of active matches, not the list
		/// length.
		/// </summary>
		internal int GetSortScaleList(CScalePosition position, ref CTrendScaleList list)
		{
			CTrendScale[] pList = new CTrendScale[cMaxScales];

			bool horizontal = position.IsHorizontal();
			int count = 0, enabled = 0;
			int colRow;

			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition scalePos = pScale.GetPosition();

				if ( horizontal )
				{
					if (!position.IsSameRow(scalePos))
						continue;

					colRow = scalePos.GetCol();
				}
				else
				{
					if (!position.IsSameCol(scalePos))
						continue;

					colRow = scalePos.GetRow();
				}
		
				if (pScale.IsActive())
				{
					enabled++;
				}
		
				// A later scale in the same slot overwrites an earlier one; ArrangeGroup validates
				// that cells are unique before calling this.
				pList[colRow] = pScale;
				count++;
			}
		
			list.RemoveAll();
			for (int n = 0; n < count; n++)
			{
				CTrendScale pScale = pList[n];

				if ((pScale != null))
				{
					CTrendObiator pObiator = (CTrendObiator)pScale;
					list.Add(pObiator, true);
				}
			}
	
			return enabled;
		}
		/// <summary>
		/// Appends, without clearing list, each scale whose group bit is set in groupMask, and
		/// returns how many matched.
		/// </summary>
		internal int GetInnerScaleList(CBitmask groupMask, ref CTrendScaleList list)
		{
			int count = 0;
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CScalePosition scalePos = pScale.GetPosition();
				CScalePosition.eScaleGroup group = scalePos.GetGroup();
		
				if ( groupMask.IsSet((int)group) )
				{
					if ( pScale != null  )
					{
						CTrendObiator pObiator = pScale;
						list.Add(pObiator, true);
					}
					count++;
				}
			}
	
			return count;
		}

		/// <summary>
		/// Arranges every group from sgFirst up to but not including sgLast. A failing group does
		/// not stop the rest; it only makes the result false.
		/// </summary>
		internal bool ArrangeScales()
		{
			bool res = true;

			for ( CScalePosition.eScaleGroup group = CScalePosition.eScaleGroup.sgFirst; 
					group < CScalePosition.eScaleGroup.sgLast; group++)
			{
				res &= ArrangeGroup(group);				
			}

			return res;
		}

		/// <summary>
		/// Equalises sizes in the left and right y groups; the right group is attempted even if the
		/// left fails.
		/// </summary>
		internal bool ReSizeYScales()
		{
			bool res = ReSizeScales(CScalePosition.eScaleGroup.sgLeft);
			res &= ReSizeScales(CScalePosition.eScaleGroup.sgRight);
			return res;
		}
		
		#region move scale
		internal bool MoveScale(ref CTrendScale srcScale, ref CScalePosition dstPosition)
		{
			return MoveScale(ref srcScale, ref dstPosition, false, false);
		}
		/// <summary>
		/// Moves srcScale to dstPosition and rearranges the affected groups. Within one vertical
		/// column (unless moveBetween), rows are reordered and the destination takes the source
		/// size; within one horizontal row, columns are reordered. Otherwise the source row or
		/// column is closed first. The scale then starts a new last row or column of size 100 when
		/// the target is empty, goes into a newly opened row or column with moveBetween, or splits
		/// the occupied target. dstPosition may be changed; if arranging fails, the position read
		/// just before SetPosition is restored and false returned.
		/// </summary>
		internal bool MoveScale(ref CTrendScale srcScale, ref CScalePosition dstPosition, 
										bool moveFront, bool moveBetween)
		{
			bool bIsShiftLeft = false;
			bool res = false;
			CScalePosition srcPosition = srcScale.GetPosition();

			// A reference check; with moveBetween the scale is still inserted as a new row or
			// column.
			if (( srcPosition == dstPosition ) & !moveBetween)
			{	// no action required
				return true;	
			}
	
			if ( dstPosition.IsSameVertCol(srcPosition) & !moveBetween)
			{	// move in srcScale column
				if ( !MoveScaleInCol(srcPosition, dstPosition))
				{
					return false;
				}
				dstPosition.SetSize(srcPosition.GetSize());
			}
			else
			if ( dstPosition.IsSameHorizRow(srcPosition) )
			{	// move in x row
				if ( !MoveScaleInRow(srcPosition, dstPosition) )
				{
					return false;
				}
			}
			else
			{
				if ( srcPosition.IsHorizontal())
				{	// close srcScale row
					if ( DeleteScaleInRow(srcScale) && dstPosition.IsBottomRow(srcPosition) )
					{
						// by deleting a groups last row the whole group moves upwards
					}
				}
				else
				{	// close srcScale column
					// When the source column vanished and the target lay to its right, the target
					// moves one column left too, and InsertScaleInCol is told so it reads
					// m_ConfGroups at the old column.
					if ( DeleteScaleInCol(srcScale) && dstPosition.IsRightCol(srcPosition) )
					{
						dstPosition.ShiftLeft();
						bIsShiftLeft = true;
						// by deleting a groups last column the whole group moves left
					}
				}
		
				if ( moveBetween)
				{
					dstPosition.SetTotal();
				}

				if ( dstPosition.IsHorizontal() )		
				{	// move srcScale to an x row
					// An empty target row: the scale starts a new row after the group's configured
					// rows and fills it.
					if ( GetConfRowScaleCount(dstPosition) == 0 )
					{
						dstPosition.SetCol(0);
						dstPosition.SetRow((short)GetConfGroupRowCount(dstPosition));
						dstPosition.SetSize(100.0);

						res = true;
					}
					else if ( moveBetween )
					{
						res = InsertScaleBetweenRows(ref dstPosition);
					}
					else
					{
						res = InsertScaleInRow(srcScale, ref dstPosition, moveFront);
					}
				}
				else
				{	// move srcScale to an y column
					if ( GetConfColScaleCount(dstPosition) == 0 )
					{
						dstPosition.SetRow(0);
						dstPosition.SetCol((short)GetConfGroupColCount(dstPosition));
						dstPosition.SetSize(100.0);
						
						res = true;
					}
					else if ( moveBetween )
					{
						res = InsertScaleBetweenCols(ref dstPosition);
					}
					else
					{
						res = InsertScaleInCol(srcScale, ref dstPosition, moveFront, bIsShiftLeft);
					}
				}
		
				if ( !res )
				{
					return false;
				}
			}

			CScalePosition	srcPos = srcScale.GetPosition();

			srcScale.SetPosition(dstPosition);
			
			CScalePosition.eScaleGroup	srcGroup = srcPosition.GetGroup();
			CScalePosition.eScaleGroup	dstGroup = dstPosition.GetGroup();
		
			// Scales shifted in both the source and the destination group, so each is rearranged.
			res = ArrangeGroup(srcGroup);
			if (srcGroup != dstGroup)
			{
				res &= ArrangeGroup(dstGroup);
			}
		
			if ( !res)
			{
				srcScale.SetPosition(srcPos);
			}

			return res;		
		}
		#endregion
		#region ChangeScaleSize
		/// <summary>
		/// Picks the entry after startIdx in scaleList, ignoring entries equal to srcIndex, or the
		/// first other entry when startIdx is negative. It returns that y scale only if it shares
		/// srcPosition's group and column. Example: list 4, 7, 9 with srcIndex 4: startIdx -1 gives
		/// y scale 7, startIdx 7 gives 9, and startIdx 9 gives null.
		/// </summary>
		internal CTrendScale GetNextScaleFromList(short[] scaleList, short startIdx, 
													CScalePosition srcPosition, short srcIndex)
		{
			if (scaleList == null)
				return null;

			short index = -1;
			for (short n = 0; n < scaleList.Length; n++)
			{
				if (scaleList[n] == srcIndex)
				{
					continue;
				}

				if (startIdx < 0)
				{
					index = scaleList[n];
					break;
				}

				if (scaleList[n] == startIdx)
				{
					if (n + 1 >= scaleList.Length)
					{
						break;
					}
					
					index = scaleList[n + 1];
					break;
				}
			}

			if (index >= 0)
			{
				CTrendScale pScale = GetYScale(index);

				if (pScale != null)
				{
					CScalePosition position = pScale.GetPosition();
					if (position.IsSameGroup(srcPosition) && (position.IsSameCol(srcPosition)))
					{
						return pScale;
					}
				}
			}

			return null;
		}
		/// <summary>
		/// Counts entries other than srcIdx; list 4, 7, 9 with srcIdx 4 gives 2.
		/// </summary>
		internal short GetScaleListLenght(short[] scaleList, short srcIdx)
		{
			short cnt = 0;
			for (int i = 0; i < scaleList.Length; i ++)
			{
				if (scaleList[i] != srcIdx)
					cnt ++;
			}

			return cnt;
		}

		/// <summary>
		/// Resizes scale to size by passing the difference to neighbours in its column, starting
		/// with the row before it (usePrecScale) or after it. Without forcedSize, one neighbour
		/// absorbs the change. With forcedSize, the change runs on through further neighbours: the
		/// following rows, or the order given in scaleList. Each step is checked with ArrangeGroup,
		/// and on failure the last accepted positions are restored. Returns false when the size is
		/// unchanged, no neighbour exists or a step fails.
		/// </summary>
		internal bool ChangeScaleSize(ref CTrendScale scale, double size, bool usePrecScale, bool forced, 
										short[] scaleList, bool forcedSize)
		{
			CScalePosition position = scale.GetPosition();

			if (position.GetSize() == size)
				return false;

			int rowCount = GetConfColScaleCount(position);
			short row = position.GetRow();

			if (usePrecScale)
			{
				row--;
			} 
			else 
			{
				row++;
			}

			// forced keeps the neighbour in range: -1 becomes 1, and a row past the end becomes
			// rowCount - 2, so with 4 rows a step from row 3 to 4 gives 2.
			if (forced)
			{
				if (row < 0)
				{
					row = 1;
				}
				else if (row >= rowCount)
				{
					row = (short)(rowCount - 2);
				}
			}

			if (!forcedSize)
			{			
				CScalePosition secondPos = position;
				secondPos.SetRow(row);
				CTrendScale secondScale = FindScale(secondPos);

				if (secondScale == null)
				{			
					return false;
				}

				CScalePosition oldPos = scale.GetPosition();
				CScalePosition secondOldPos = secondScale.GetPosition();
		
				double delta = size - position.GetSize();
		
				// AddSize returns the change actually applied, which may be less than asked; only
				// that amount is passed on.
				delta = scale.AddSize(delta);
				if (delta == 0.0)
				{
					return false;
				}
				double iDelta = secondScale.AddSize(-(delta));
				// If the neighbour absorbed less, the difference is taken back from scale.
				// Example: +10 applied and a neighbour return of -6 give scale -4, so it grows by
				// 6 net.
				if (-(iDelta) != delta)
				{
					scale.AddSize(-iDelta - delta);
				}

				if (ArrangeGroup(position.GetGroup()))
				{
					return true;
				}
		
				scale.SetPosition(oldPos);
				secondScale.SetPosition(secondOldPos);			
			}
			else
			{
				if (scaleList == null)
				{
					CScalePosition secondPos = position;
					secondPos.SetRow(row);
					CTrendScale secondScale = FindScale(secondPos);

					if (secondScale == null)
					{	
						return false;
					}

					CScalePosition oldPos = scale.GetPosition();
					CScalePosition secondOldPos = secondScale.GetPosition();
			
					double delta = size - position.GetSize();
					delta = scale.AddSize(delta);
					if (delta == 0.0)
					{
						return false;
					}

					bool exit = false;
					bool rollback = false;
					while (!exit)
					{
						double nDelta = 0.0;

						if (secondScale != null)
						{
							nDelta = secondScale.AddSize(-delta);
						}

						// A negative return means this neighbour gave up size. After a successful
						// arrange that state becomes the new rollback point, and the remainder
						// delta + nDelta moves to the next row. Example: delta 10 with 6 given
						// leaves 4 for the following row.
						if (nDelta < 0.0 && row < rowCount - 1 && secondScale != null)
						{
							if (ArrangeGroup(position.GetGroup()))
							{
								oldPos = scale.GetPosition();
								secondOldPos = secondScale.GetPosition();
								delta += nDelta;
								row++;
								secondPos.SetRow(row);
								secondScale = FindScale(secondPos);
							}
							else
							{
								rollback = true;
							}
						}
						else
						{
							// No further neighbour, or nothing taken: the unabsorbed remainder
							// goes back to scale and the layout is checked once more.
							if (-(nDelta) != delta)
							{
								scale.AddSize(-nDelta - delta);
							}

							if (ArrangeGroup(position.GetGroup()))
							{
								return true;
							}

							rollback = true;
						}

						// Only the last accepted step is undone; earlier steps already passed
						// ArrangeGroup.
						if (rollback)
						{
							scale.SetPosition(oldPos);
							if (secondScale != null)
							{
								secondScale.SetPosition(secondOldPos);
							}
							exit = true;
						}
					} //~while
				}
				else
				{
					// Neighbours follow scaleList order through GetNextScaleFromList, and the
					// chain goes on while a next scale is found, however much each absorbs.
					CScalePosition tempPos = null;
					CTrendScale firstScale = null;

					tempPos = position;					
					tempPos.SetRow(row);					
					firstScale = FindScale(tempPos);
	
					if (firstScale == null)
					{
						return false;
					}
	
					CScalePosition scaleOldPos = scale.GetPosition();
					CScalePosition firstOldPos = firstScale.GetPosition();
			
					double delta = size - position.GetSize();
	
					delta = scale.AddSize(delta);
					if (delta == 0.0)
					{
						return false;
					}
			
					bool exit = false;
					bool rollback = false;
					while (!exit)
					{
						double nDelta = 0.0;
						
						if (firstScale != null)
						{
						    nDelta = firstScale.AddSize(-delta);
						}

						if (firstScale != null)
						{
							if (ArrangeGroup(position.GetGroup()))
							{
								scaleOldPos = scale.GetPosition();
								firstOldPos = firstScale.GetPosition();
								delta += nDelta;
								firstScale = GetNextScaleFromList(scaleList, firstScale.GetIndex(), tempPos, scale.GetIndex());

								if (firstScale != null)
								{
									tempPos = firstScale.GetPosition();
									row = tempPos.GetRow();									
								}
							}
							else
							{
								rollback = true;
							}
						}
						else
						{
							if (-(nDelta) != delta)
							{
								scale.AddSize(-nDelta - delta);
							}

							if (ArrangeGroup(position.GetGroup()))
							{
								return true;
							}
							
							rollback = true;
						}

						if (rollback)
						{
							scale.SetPosition(scaleOldPos);
							if (firstScale != null)
							{
								firstScale.SetPosition(firstOldPos);
							}
							exit = true;
						}

					} //~while
				}
			}
			

			return false;
		}
		#endregion
		
		#region moveSizedScale
		/// <summary>
		/// Moves srcScale with moveFront set. If dstPosition asks for a different size, it then
		/// resizes with forced neighbour choice, using the destination's ScaleList and ForcedSize.
		/// The size is read before MoveScale, which may overwrite dstPosition's size. When the size
		/// differs, a failed move still goes on to the resize.
		/// </summary>
		internal bool MoveSizedScale(ref CTrendScale srcScale, ref CScalePosition dstPosition)
		{
			CScalePosition	scalePos = srcScale.GetPosition();
			bool flag = dstPosition.GetSize() != scalePos.GetSize();
			double dstSize = dstPosition.GetSize();

			if (!MoveScale(ref srcScale, ref dstPosition, true, false) && !flag)
			{
				return false;
			}

			return (!flag || ChangeScaleSize(ref srcScale, dstSize, false, true, dstPosition.ScaleList, dstPosition.ForcedSize));
		}
		#endregion
		#region Update
		internal void Update()
		{
			ValidateType();
		}
		#endregion
		/// <summary>
		/// Counts come from m_ViewGroups, after empty rows and columns are cleared.
		/// </summary>
		internal void GetArrangement(ref int leftCols, ref int rightCols, ref int topRows, ref int bottomRows)
		{
			leftCols = m_ViewGroups.GetLeftColCount();
			rightCols = m_ViewGroups.GetRightColCount();
			topRows = m_ViewGroups.GetTopRowCount();
			bottomRows = m_ViewGroups.GetBottomRowCount();
		}
		/// <summary>
		/// Region n goes to list entry n, so regions must be indexed like this list; all scales
		/// share the two rectangles.
		/// </summary>
		internal void SetRegions(CScaleRegions regions, CRectEx trendRect, CRectEx curveRect)
		{
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				pScale.SetRegion(regions[n]);
				pScale.SetTrendRect(trendRect);
				pScale.SetCurveRect(curveRect);
			}
		}
		internal void SetFontSize(int fontSize)
		{
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				pScale.SetFontSize(fontSize);
			}
		}

		#region ToopTip
		internal void SetToolTipDatas(ref CTrendScale pDestScale, Point point)
		{
			if (pDestScale != null)
			{
				pDestScale.SetMousePoint(point);
			}
		}

		internal void SetToolTipWindow(ref CTrendScale pDestScale, CTooltip newValue, CScaleData.eToolTipType type)
		{
			if (pDestScale != null)
			{
				pDestScale.SetToolTipWindow(newValue, type);
			}
		}
		#endregion

		/// <summary>
		/// Draws in priority-list order, so later entries are drawn after earlier ones.
		/// </summary>
		internal void Draw(CTrendGraphics pdc)
		{
			for (int n = 0; n < m_TrendScalePriorityList.GetCount(); n++)
			{
				CTrendScale pScale = m_TrendScalePriorityList.GetTData(n);
				pScale.Draw(pdc);
			}
		}
		internal void DrawAuxLines(CTrendGraphics pdc, CRectEx rect, CBitmask groupMask)
		{
			for (int n = 0; n < m_TrendScalePriorityList.GetCount(); n++)
			{
				CTrendScale pScale = m_TrendScalePriorityList.GetTData(n);
				pScale.DrawAuxLine(pdc, rect, groupMask);
			}
		}
		#region HitTest
		/// <summary>
		/// Returns the first active scale in list order whose scale, legend or overview rectangle
		/// contains point, checked in that order, and reports which part in typePos; otherwise
		/// reports ttInvalid and returns null.
		/// </summary>
		internal CTrendScale HitTest(Point point, ref CScaleData.eToolTipType typePos)
		{
			for (int n = 0; n < GetCount(); n++)
		    {
				CTrendScale pScale = GetScale(n);
			    if (pScale.IsActive())
			    {
				    CScaleRegion region = pScale.GetRegion();
				    CRectEx scaleRect = region.GetScaleRect();
				    if (scaleRect.PtInRect(point))
				    {
					    typePos = CScaleData.eToolTipType.ttScaleData;
					    return pScale;
				    }
				    CRectEx legendRect = region.GetLegendRect();
				    if (legendRect.PtInRect(point))
				    {
					    typePos = CScaleData.eToolTipType.ttLegend;
					    return pScale;
				    }
				    CRectEx overviewRect = region.GetOverviewRect();
				    if (overviewRect.PtInRect(point))
				    {
					    typePos = CScaleData.eToolTipType.ttOverview;
					    return pScale;
				    }
			    }
		    }
		    typePos = CScaleData.eToolTipType.ttInvalid;
		    return null;
		}

		/// <summary>
		/// Legend-only form of HitTest: returns the first active scale whose legend rectangle
		/// contains point.
		/// </summary>
		internal CTrendScale HitTestLegend(Point point)
		{
			for (int n = 0; n < GetCount(); n++)
		    {
				CTrendScale pScale = GetScale(n);
				if (pScale.IsActive())
			    {
				    CScaleRegion region = pScale.GetRegion();
				    CRectEx legendRect = region.GetLegendRect();
				    if (legendRect.PtInRect(point))
				    {
					    return pScale;
				    }
			    }
		    }
		    return null;
		}
		#endregion
		/// <summary>
		/// For each active, non-binary scale, the current range is reset to the old range its range
		/// object holds.
		/// </summary>
		internal void RestoreLastRange ()
		{
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				if ((pScale.IsActive()) && (!pScale.GetBinary()))
				{
					CScaleRange range = pScale.GetRange();
					CVariantValueRange valueRange = range.GetOldCurRange();
					range.SetCurRange(valueRange);
				}
			}
		}

		#region DragHitTest
		/// <summary>
		/// While dragging, finds the active scale other than pSrcScale whose whole region contains
		/// point. dockable reports, from the view layout, whether pSrcScale may dock there, and
		/// stays false when nothing is hit. The hit column's end marks are refreshed before
		/// returning.
		/// </summary>
		internal CTrendScale DragHitTest(Point point, CTrendScale pSrcScale, ref bool dockable)
		{
			dockable = false;
			for (int n = 0; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				if (pScale.IsActive() && pScale != pSrcScale)
				{
					CScaleRegion region = pScale.GetRegion();
					CScalePosition position = pScale.GetPosition();
					CRectEx regionRect = region.GetClone();
					if (regionRect.PtInRect(point))
					{
						dockable = pSrcScale.IsDockingScale(pScale, m_ViewGroups);
						SetColPosition(ref position);
						return pScale;
					}
				}
			}
			return null;
		}
		#endregion
		/// <summary>
		/// Moves pScale within the drawing order after its priority changed. If its priority does
		/// not exceed the last entry's, the target is just before the first other entry that has a
		/// higher priority, or an equal priority and a higher index. Otherwise, or if none is
		/// found, the target is the last position. Example: priorities 0, 0, 5, 8 with the first
		/// scale now at 6 stop at the 8 in position 3 and pass 2 to Move. Returns false if pScale
		/// is not in the list.
		/// </summary>
		internal bool PriorityChanged(CTrendScale pScale)
		{
			int moveIndex = -1, insertBeforeIdx = -1;
			int prio = pScale.GetPriority();
			CTrendScale pListScale;

			int count = m_TrendScalePriorityList.GetCount();
			pListScale = m_TrendScalePriorityList.GetTData(count - 1);
			int lastPrio = pListScale.GetPriority();

			int n = 0;
			if (prio <= lastPrio)
			{
				for (; n < m_TrendScalePriorityList.GetCount(); n ++)
				{
					pListScale = m_TrendScalePriorityList.GetTData(n);
					if (pListScale == pScale)
					{
						moveIndex = n;
					}
					else
					{
						int lPrio = pListScale.GetPriority();
						if ((lPrio >= prio) && !(lPrio == prio && pListScale.GetIndex() < pScale.GetIndex()))
						{
							insertBeforeIdx = (n > 0) ? n - 1 : 0;
							break;
						}
					}
				}
			}

			if (insertBeforeIdx == - 1)
		    {
				insertBeforeIdx = count - 1;
		    }

			// Finishes the search for pScale's current position from where the first scan stopped.
			while (moveIndex == -1 && n < m_TrendScalePriorityList.GetCount())
			{
				pListScale = m_TrendScalePriorityList.GetTData(n);
				if (pListScale == pScale)
				{
					moveIndex = n;
				}
				n ++;
			}
		
			if ((moveIndex  == -1) | (insertBeforeIdx == -1))
			{
				return false;
			}

			CTrendObiator pObiator = (CTrendObiator)pScale;
			return m_TrendScalePriorityList.Move(insertBeforeIdx, ref pObiator, moveIndex);
		}

		internal void Register(CSubiator pSubiator)
		{
			Register(pSubiator, 0);
		}
		/// <summary>
		/// Registers each scale from list index first onward with pSubiator as a CObsleague; the
		/// one-argument form starts at 0.
		/// </summary>
		internal void Register(CSubiator pSubiator, int first)
		{
			for (int n = first; n < GetCount(); n++)
			{
				CTrendScale pScale = GetScale(n);
				CObsleague pObsleague = (CObsleague)pScale;
				pSubiator.Register(pObsleague);
			}
		}
	} //~class CTrendScaleList
}

/*
 * Runs the drag-and-drop of a trend scale and draws the drag feedback. CScaleDragHandler is
 * attached to a scale and, on each Move, works out which scale or curve area lies under the
 * pointer. On release it moves, merges or re-pairs the scale in the CTrendScaleList.
 * CScaleDragBitmaps owns the five arrow and center bitmaps that mark where a drop would land, and
 * draws them inside the destination rectangle. Each Move resets those bitmaps, picks the arrows
 * allowed for the source and destination scale classes, splits the destination rectangle into a
 * 3x3 grid, highlights the chosen arrow and computes a translucent echo rectangle. Draw only
 * paints the state that Attach and Move left behind, so Attach must come before Move and Move
 * before Draw.
 */
using System;

namespace TrendViewer3.Net20
{
    using System.Drawing;
    using LANTAVIA.Libraries;
    using LANTAVIA.Libraries.TrendLib;
    using LANTAVIA.Libraries.TrendLib.MfcLib;

    // ***********************************
    // CScaleDragBitmaps
    // ***********************************
    internal class CScaleDragBitmaps
    {
        internal const int MAX_MANAGER_BMPS = 5;
        /// <summary>
        /// Entries are indexed 0 top, 1 right, 2 bottom, 3 left and 4 center, matching eBmpState,
        /// which DrawBitmap casts straight to an index.
        /// </summary>
        private sBitmap[] m_Bitmaps = new sBitmap[MAX_MANAGER_BMPS];
        /// <summary>
        /// Bits 0 to 4 hold the visibility flags of the same five bitmaps, in the same order;
        /// DrawInRect reads them.
        /// </summary>
        private CBitmask m_State = new CBitmask();

        internal CScaleDragBitmaps()
        {
            string sRsc = string.Empty;
            string sg = this.GetType().Namespace;

            // Each entry gets an off image name at eHBmp.hOff and an on image name at eHBmp.hOn;
            // the highlight setters later pick one of the two by that index.
            m_Bitmaps[0] = new sBitmap();
            m_Bitmaps[0].m_Res[(int)eHBmp.hOff] = sg + ".Ressource.ARROW_TOP_OFF.bmp";
            m_Bitmaps[0].m_Res[(int)eHBmp.hOn] = sg + ".Ressource.ARROW_TOP_ON.bmp";

            m_Bitmaps[1] = new sBitmap();
            m_Bitmaps[1].m_Res[(int)eHBmp.hOff] = sg + ".Ressource.ARROW_RIGHT_OFF.bmp";
            m_Bitmaps[1].m_Res[(int)eHBmp.hOn] = sg + ".Ressource.ARROW_RIGHT_ON.bmp";

            m_Bitmaps[2] = new sBitmap();
            m_Bitmaps[2].m_Res[(int)eHBmp.hOff] = sg + ".Ressource.ARROW_BOTTOM_OFF.bmp";
            m_Bitmaps[2].m_Res[(int)eHBmp.hOn] = sg + ".Ressource.ARROW_BOTTOM_ON.bmp";

            m_Bitmaps[3] = new sBitmap();
            m_Bitmaps[3].m_Res[(int)eHBmp.hOff] = sg + ".Ressource.ARROW_LEFT_OFF.bmp";
            m_Bitmaps[3].m_Res[(int)eHBmp.hOn] = sg + ".Ressource.ARROW_LEFT_ON.bmp";

            m_Bitmaps[4] = new sBitmap();
            m_Bitmaps[4].m_Res[(int)eHBmp.hOff] = sg + ".Ressource.CIRCLE_CENTER_OFF.bmp";
            m_Bitmaps[4].m_Res[(int)eHBmp.hOn] = sg + ".Ressource.CIRCLE_CENTER_ON.bmp";

            // Every entry starts at 0,0 with its off image loaded; DrawInRect or DrawSourceInRect
            // sets the real coordinates before each draw.
            for (System.Int16 i = 0; i < MAX_MANAGER_BMPS; i++)
            {
                m_Bitmaps[i].m_pBitmap = new CTransBmpView();
                m_Bitmaps[i].m_X = 0;
                m_Bitmaps[i].m_Y = 0;
                m_Bitmaps[i].m_pBitmap.LoadBitmap(m_Bitmaps[i].m_Res[(int)eHBmp.hOff]);
            }

            // Leaves all five hidden and unhighlighted, so nothing is drawn until a caller turns
            // flags on.
            ResetBitmaps();
        }

        internal void Dispose()
        {
        }

        // Set(). bool type
        internal bool GetDrawTop() { return (m_State.IsSet(0)); }
        /// <summary>
        /// The bit number of each flag equals the eBmpState value of its bitmap.
        /// </summary>
        internal void SetDrawTop(bool newValue) { m_State.Set(0, newValue); }
        internal bool GetDrawRight() { return (m_State.IsSet(1)); }
        internal void SetDrawRight(bool newValue) { m_State.Set(1, newValue); }
        internal bool GetDrawBottom() { return (m_State.IsSet(2)); }
        internal void SetDrawBottom(bool newValue) { m_State.Set(2, newValue); }
        internal bool GetDrawLeft() { return (m_State.IsSet(3)); }
        internal void SetDrawLeft(bool newValue) { m_State.Set(3, newValue); }
        internal bool GetDrawMid() { return (m_State.IsSet(4)); }
        internal void SetDrawMid(bool newValue) { m_State.Set(4, newValue); }

        // Set(). Bitmap stuff
        internal void SetTopHighlighted(short newValue)
        {
            // newValue indexes m_Res directly, so it must be 0 (eHBmp.hOff) or 1 (eHBmp.hOn); only
            // the image changes, while position and visibility stay as they are.
            m_Bitmaps[0].m_pBitmap.ReplaceTransBitmap(m_Bitmaps[0].m_Res[(int)newValue]);
        }
        internal void SetRightHighlighted(short newValue)
        {
            m_Bitmaps[1].m_pBitmap.ReplaceTransBitmap(m_Bitmaps[1].m_Res[(int)newValue]);
        }
        internal void SetBottomHighlighted(short newValue)
        {
            m_Bitmaps[2].m_pBitmap.ReplaceTransBitmap(m_Bitmaps[2].m_Res[(int)newValue]);
        }
        internal void SetLeftHighlighted(short newValue)
        {
            m_Bitmaps[3].m_pBitmap.ReplaceTransBitmap(m_Bitmaps[3].m_Res[(int)newValue]);
        }
        internal void SetMidHighlighted(short newValue)
        {
            m_Bitmaps[4].m_pBitmap.ReplaceTransBitmap(m_Bitmaps[4].m_Res[(int)newValue]);
        }

        // Draw - Specific drawing function of CScaleDragHandler
        internal void DrawInRect(Graphics pdc, CRectEx rect)
        {
            // Each visible bitmap is placed against the matching edge of rect and centered along
            // it. For example, a 100 wide rect at Left 10 with a 20 wide arrow gives X = 10 + (100
            // - 20) / 2 = 50 on the top edge.
            if (GetDrawTop())
            {
                m_Bitmaps[0].m_X = rect.Left + (rect.Width - m_Bitmaps[0].m_pBitmap.Width) / 2;
                m_Bitmaps[0].m_Y = rect.Top;
                this.DrawBitmap(pdc, eBmpState.bmpTop);
            }
            if (GetDrawRight())
            {
                // The right arrow sits flush with the right edge: X is rect.Right minus the bitmap
                // width, so the arrow stays inside rect.
                m_Bitmaps[1].m_X = rect.Right - m_Bitmaps[1].m_pBitmap.Width;
                m_Bitmaps[1].m_Y = rect.Top + (rect.Height - m_Bitmaps[1].m_pBitmap.Height) / 2;
                this.DrawBitmap(pdc, eBmpState.bmpRight);
            }
            if (GetDrawBottom())
            {
                m_Bitmaps[2].m_X = rect.Left + (rect.Width - m_Bitmaps[2].m_pBitmap.Width) / 2;
                m_Bitmaps[2].m_Y = rect.Bottom - m_Bitmaps[2].m_pBitmap.Height;
                this.DrawBitmap(pdc, eBmpState.bmpBottom);
            }
            if (GetDrawLeft())
            {
                m_Bitmaps[3].m_X = rect.Left;
                m_Bitmaps[3].m_Y = rect.Top + (rect.Height - m_Bitmaps[3].m_pBitmap.Height) / 2;
                this.DrawBitmap(pdc, eBmpState.bmpLeft);
            }
            if (GetDrawMid())
            {
                // The center circle is centered on both axes, but its X halves the rect width and
                // the bitmap width separately. With width 100 and bitmap 21 this gives offset 40,
                // where the top formula gives 39.
                m_Bitmaps[4].m_X = rect.Left + rect.Width / 2 - m_Bitmaps[4].m_pBitmap.Width / 2;
                m_Bitmaps[4].m_Y = rect.Top + (rect.Height - m_Bitmaps[4].m_pBitmap.Height) / 2;
                this.DrawBitmap(pdc, eBmpState.bmpMid);
            }
        }

        /// <summary>
        /// Draws only the center circle, centered in rect, and only when its visibility flag is
        /// set; the four arrow flags are not read.
        /// </summary>
        internal void DrawSourceInRect(Graphics pdc, CRectEx rect)
        {
            if (GetDrawMid())
            {
                m_Bitmaps[4].m_X = rect.Left + (rect.Width - m_Bitmaps[4].m_pBitmap.Width) / 2;
                m_Bitmaps[4].m_Y = rect.Top + (rect.Height - m_Bitmaps[4].m_pBitmap.Height) / 2;
                this.DrawBitmap(pdc, eBmpState.bmpMid);
            }
        }

        // Direct bitmap drawing
        internal void DrawBitmap(Graphics pdc, eBmpState value)
        {
            // Uses the X and Y last stored by DrawInRect or DrawSourceInRect, so a direct call
            // draws at the previous position (0,0 at first); Color.White is passed as the color
            // argument of CTransBmpView.Draw.
            m_Bitmaps[(int)value].m_pBitmap.Draw(pdc, (int)m_Bitmaps[(int)value].m_X, (int)m_Bitmaps[(int)value].m_Y, Color.White);
        }

        // Hides all bitmaps and removes the highlighting
        internal void ResetBitmaps()
        {
            // SetScaleInsertPos calls this at the start of every decision, so arrows and
            // highlights from the previous pointer position never remain.
            SetDrawTop(false);
            SetDrawRight(false);
            SetDrawBottom(false);
            SetDrawLeft(false);
            SetDrawMid(false);
            SetTopHighlighted(0);
            SetRightHighlighted(0);
            SetBottomHighlighted(0);
            SetLeftHighlighted(0);
            SetMidHighlighted(0);
        }

        /// <summary>
        /// Index into sBitmap.m_Res: 0 selects the off image, 1 the highlighted one.
        /// </summary>
        internal enum eHBmp
        {
            hOff,
            hOn
        }
        /// <summary>
        /// Index into m_Bitmaps and bit number in m_State for each of the five bitmaps.
        /// </summary>
        internal enum eBmpState
        {
            bmpTop,
            bmpRight,
            bmpBottom,
            bmpLeft,
            bmpMid
        }

        // **************************************************************
        // sBitmap structure
        // **************************************************************
        private class sBitmap
        {
            /// <summary>
            /// Per bitmap: the loaded image, the top-left position last computed for drawing, and
            /// the two resource names indexed by eHBmp.
            /// </summary>
            internal CTransBmpView m_pBitmap;
            internal int m_X;
            internal int m_Y;
            internal string[] m_Res = new string[2];
            internal sBitmap() { }
        }
    }   // class CScaleDragBitmaps

    // **********************************************
    // CScaleDragHandler class
    // **********************************************
    internal class CScaleDragHandler : CScaleHandler
    {
        // Methods
        private void Detach()
        {
            // Clears the scale's drag flag, lets the list lay out its scales again and then
            // releases the base handler; Cancel and the end of Detach(keyState, point) both call
            // this.
            m_pScale.SetDragDrop(false);

            m_pScaleList.ArrangeScales();
            base.Detach();
        }

        // Attributes
        private Point m_Point = new Point();
        /// <summary>
        /// Offset from the grabbed point to the source region's top-left corner, set in Attach;
        /// Draw adds it to the current pointer so the outline keeps the grip position.
        /// </summary>
        private Point m_OffPoint = new Point();
        /// <summary>
        /// Arrow and center bitmaps, reset and reconfigured on every Move.
        /// </summary>
        private CScaleDragBitmaps m_Bitmap = new CScaleDragBitmaps();

        // m_Rect in CScaleHandler holdes the source scale's rect
        private LANTAVIA.Libraries.TrendLib.CRectEx m_BitmapRect = new LANTAVIA.Libraries.TrendLib.CRectEx();
        /// <summary>
        /// Translucent preview of where the dropped scale would appear, recomputed by
        /// CalcEchoScale; all four values are -1 when no preview applies.
        /// </summary>
        private LANTAVIA.Libraries.TrendLib.CRectEx m_EchoRect = new LANTAVIA.Libraries.TrendLib.CRectEx();

        /// <summary>
        /// Target position first built by SetScaleInsertPos from the destination scale, then
        /// refined by CalcInsertPos; Detach validates it and passes it to MoveScale.
        /// </summary>
        private CScalePosition m_NewPosition = new CScalePosition();
        /// <summary>
        /// Scale under the pointer as found by Move: the dragged scale itself when over its own
        /// region, otherwise the DragHitTest result, and null over the curve area or empty space.
        /// </summary>
        private CTrendScale m_pDestScale;
        private CTrendScaleList m_pScaleList;
        /// <summary>
        /// Flags handed to MoveScale on a drop; CalcInsertPos clears both before it chooses a grid
        /// cell.
        /// </summary>
        private bool m_bMoveBetween;
        private bool m_bMoveToFirst;
        /// <summary>
        /// True when the pointer is over the curve area passed to Move; CalcInsertPos then chooses
        /// a scale group instead of a neighbor's row or column.
        /// </summary>
        private bool m_bCurvePos;
        /// <summary>
        /// Move sets this only when SetScaleInsertPos accepted the current pointer position; Detach
        /// drops nothing while it is false.
        /// </summary>
        private bool m_bMovePossible;
        private CTrendXYScale m_pXYScale;
        /// <summary>
        /// Instance that Detach activates when a vertical scale is dropped into a horizontal
        /// position, then stores as x/y scale 0.
        /// </summary>
        private CTrendXYScale m_CurXYScale = new CTrendXYScale();

        // Constructor
        internal CScaleDragHandler(CTrendScaleList pScaleList)
        {
            // Only the list is kept; all drag state starts cleared until Attach and Move fill it.
            m_pScaleList = pScaleList;
            m_pXYScale = pScaleList.GetXYScale(0);
            m_pXYScale = null;
            m_pDestScale = null;
            m_bMoveBetween = false;
            m_bMoveToFirst = false;
            m_bCurvePos = false;
            m_bMovePossible = false;
        }

        internal void Dispose()
        {
        }

        //**< Set Mouse pointer in Drag and Drop action decide position to insert
        internal bool SetScaleInsertPos(CTrendScale pSrcScale, CTrendScale pDestScale)
        {
            // Overload for a scale-on-scale target; it never treats the target as the curve area.
            return (this.SetScaleInsertPos(pSrcScale, pDestScale, false));
        }
        internal bool SetScaleInsertPos(CTrendScale pSrcScale, CTrendScale pDestScale, bool isCurvePos)
        {
            // Starts with everything hidden and unhighlighted except the center circle, then adds
            // the arrows that the class combination allows.
            m_Bitmap.ResetBitmaps();
            m_Bitmap.SetDrawMid(true);

            // Cleared here so a curve flag left by the previous Move cannot affect a
            // scale-on-scale decision.
            m_bCurvePos = false;

            if (pSrcScale == null)
                return (false);

            CTrendScale.eClass s1Class = pSrcScale.GetScClass();
            CTrendScale sc;
            CTrendXYScale xys;

            // Over the curve area a y scale may go to the left or right column. It may also go
            // above or below when it is x/y enabled and x scale 0 is shared. An x scale may go
            // above or below. No merge is offered, so the center is hidden.
            if (isCurvePos)
            {
                if (s1Class == CTrendScale.eClass.yScale)
                {
                    sc = m_pScaleList.GetXScale(0);

                    if (pSrcScale.GetXYScaleEnabled() && sc.GetShared())
                    {
                        m_Bitmap.SetDrawTop(true);
                        m_Bitmap.SetDrawBottom(true);
                    }
                    m_Bitmap.SetDrawRight(true);
                    m_Bitmap.SetDrawLeft(true);
                }
                else if (s1Class == CTrendScale.eClass.xScale)
                {
                    m_Bitmap.SetDrawTop(true);
                    m_Bitmap.SetDrawBottom(true);
                }
                m_Bitmap.SetDrawMid(false);

                m_bCurvePos = true;
                return (true);
            }

                // From here the target is another scale, and without one nothing can be dropped.
                if (pDestScale == null)
                    return (false);

                CTrendScale.eClass s2Class = pDestScale.GetScClass();

                // The new position starts as the destination's position but keeps the source's
                // size.
                m_NewPosition = pDestScale.GetPosition();
                m_NewPosition.SetSize(pSrcScale.GetPosition().GetSize());

                // Dropping a scale on itself is rejected, and no bitmap stays visible.
                if (pSrcScale == pDestScale)
                {
                    m_Bitmap.SetDrawMid(false);
                    return (false);
                }

                // For y on y, above and below are always offered, while left and right appear only
                // when the destination is not the scale held by x/y scale 0. The check reads the
                // m_pDestScale field, which Move has already set to the same scale as pDestScale.
                if ((s1Class == CTrendScale.eClass.yScale) && (s2Class == CTrendScale.eClass.yScale))
                {
                    m_Bitmap.SetDrawTop(true);
                    m_Bitmap.SetDrawBottom(true);

                    xys = m_pScaleList.GetXYScale(0);
                    bool bFlag = false;
                    if (xys != null)
                        bFlag = ((xys.GetScale() != null) && (xys.GetScale() == m_pDestScale));
                    if (!bFlag)
                    {
                        m_Bitmap.SetDrawRight(true);
                        m_Bitmap.SetDrawLeft(true);
                    }
                    return (true);
                }

                // y on x is accepted only for an x/y enabled source. Above and below appear only
                // when x scale 0 is shared, and no merge is offered. Without x/y enabling, this
                // pair falls through to false.
                if ((s1Class == CTrendScale.eClass.yScale) && (s2Class == CTrendScale.eClass.xScale)
                            && (pSrcScale.GetXYScaleEnabled()))
                {
                    sc = m_pScaleList.GetXScale(0);
                    if (pSrcScale.GetXYScaleEnabled() && sc.GetShared())
                    {
                        m_Bitmap.SetDrawTop(true);
                        m_Bitmap.SetDrawBottom(true);
                    }
                    m_Bitmap.SetDrawMid(false);
                    return (true);
                }

                // For x on x, above and below are offered along with the center (merge).
                if (s1Class == CTrendScale.eClass.xScale && s2Class == CTrendScale.eClass.xScale)
                {
                    m_Bitmap.SetDrawTop(true);
                    m_Bitmap.SetDrawBottom(true);
                    return (true);
                }

                // x on y is always accepted together with the center. Above and below appear only
                // when the y destination is the scale held by x/y scale 0.
                if (s1Class == CTrendScale.eClass.xScale && s2Class == CTrendScale.eClass.yScale)
                {
                    xys = m_pScaleList.GetXYScale(0);

                    if (xys != null && xys.GetScale() == pDestScale)
                    {
                        m_Bitmap.SetDrawTop(true);
                        m_Bitmap.SetDrawBottom(true);
                    }

                    return (true);
                }
                return (false);
        }

        // Calculates '9' pos within destination rect
        internal void CalcInsertPos(Point point, ref System.Int32 posVertical, ref System.Int32 posHorizontal)
        {
            // Cells run 0..2 from top to bottom and from left to right. Each defaults to 1
            // (center) when m_BitmapRect is under 3 pixels in that direction, because the third
            // would then be 0. For example, Top 0, Bottom 90 and Y 65 give 65 / 30 = 2, the bottom
            // row. A point outside the rect can yield values below 0 or above 2, which fall into
            // the default branches below.
            posVertical = 1;
            posHorizontal = 1;

            if (((m_BitmapRect.Bottom - m_BitmapRect.Top) / 3) > 0)
                posVertical = ((point.Y - m_BitmapRect.Top) / ((m_BitmapRect.Bottom - m_BitmapRect.Top) / 3));
            if (((m_BitmapRect.Right - m_BitmapRect.Left) / 3) > 0)
                posHorizontal = ((point.X - m_BitmapRect.Left) / ((m_BitmapRect.Right - m_BitmapRect.Left) / 3));

            // row starts at 0, so every middle-row choice targets row 0 of the chosen column.
            System.Int16 row = 0;
            System.Int16 col = 0;
            System.Int32 horzRow = 0;
            System.Int32 horzCol = 0;
            System.Int32 vertRow = 0;
            System.Int32 vertCol = 0;

            m_bMoveBetween = false;
            m_bMoveToFirst = false;

            // Only horzRow is read below, as the column for a left drop over the curve area.
            m_pScaleList.GetArrangement(ref horzRow, ref horzCol, ref vertRow, ref vertCol);

            if (posVertical == 1)
            {
                switch (posHorizontal)
                {
                    // Left third of the middle row: over the curve area this targets the left
                    // group at column horzRow; otherwise it keeps the destination's column, where
                    // the right third uses that column + 1.
                    case 0:
                        if (m_bCurvePos)
                        {
                            m_NewPosition.SetPosition(CScalePosition.eScaleGroup.sgLeft, 0, 0);
                            col = (short)horzRow;
                        }
                        else
                            col = m_NewPosition.GetCol();

                        m_NewPosition.SetPosition(m_NewPosition.GetGroup(), row, (short)col);
                        m_bMoveBetween = true;
                        break;
                    // Center cell: over the curve area this targets the right group, column 0, and
                    // otherwise the destination's column. For a scale target, Move also sets a
                    // merge scale here, and Detach then merges instead of calling MoveScale.
                    case 1:
                        if (m_bCurvePos)
                            m_NewPosition.SetPosition(CScalePosition.eScaleGroup.sgRight, 0, 0);
                        else
                            col = m_NewPosition.GetCol();
                        m_NewPosition.SetPosition(m_NewPosition.GetGroup(), row, (short)col);
                        m_bMoveBetween = true;
                        break;
                    // Right third: the destination's column + 1, or over the curve area the right
                    // group at column 0.
                    case 2:
                        if (m_bCurvePos)
                            m_NewPosition.SetPosition(CScalePosition.eScaleGroup.sgRight, 0, 0);
                        else
                            col = (short)(m_NewPosition.GetCol() + 1);
                        m_NewPosition.SetPosition(m_NewPosition.GetGroup(), row, (short)col);
                        m_bMoveBetween = true;
                        break;
                    default:
                        break;
                }
            }
            else
            {
                // The top and bottom thirds keep the destination's column and adjust only the row.
                row = m_NewPosition.GetRow();
                switch (posVertical)
                {
                    // Top third: over the curve area this targets the first group, row 0.
                    // Otherwise, when the source is in the same vertical column with destination
                    // row = source row + 1 and above 0, the row drops by one; source row 2 and
                    // destination row 3 give row 2. m_bMoveToFirst is set in both cases.
                    case 0:
                        if (m_bCurvePos)
                        {
                            m_NewPosition.SetPosition(CScalePosition.eScaleGroup.sgFirst, 0, 0);
                            row = 0;
                        }
                        else if (m_NewPosition.IsSameVertCol(m_pScale.GetPosition())
                            && row == (m_pScale.GetPosition().GetRow() + 1)
                            && row > 0)
                            row--;
                        m_NewPosition.SetPosition(m_NewPosition.GetGroup(), row, m_NewPosition.GetCol());
                        m_bMoveToFirst = true;
                        break;
                    // Bottom third: over the curve area this targets the bottom group, row 0, with
                    // m_bMoveToFirst set. Otherwise, when the source is in the same column with
                    // destination row = source row - 1, the row rises by one, and m_bMoveToFirst
                    // stays false; source row 3 and destination row 2 give row 3.
                    case 2:
                        if (m_bCurvePos)
                        {
                            m_NewPosition.SetPosition(CScalePosition.eScaleGroup.sgBottom, 0, 0);
                            row = 0;
                            m_bMoveToFirst = true;
                        }
                        else if (m_NewPosition.IsSameVertCol(m_pScale.GetPosition())
                            && (row == (m_pScale.GetPosition().GetRow() - 1)))
                            row++;
                        m_NewPosition.SetPosition(m_NewPosition.GetGroup(), row, m_NewPosition.GetCol());
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Only switches highlights on; the off state comes from the ResetBitmaps call in
        /// SetScaleInsertPos, which must run first on each Move. The middle row selects left,
        /// center or right, while the top and bottom rows, corners included, select top or bottom.
        /// </summary>
        internal void SetHighlighted(System.Int32 posVertical, System.Int32 posHorizontal)
        {
            if (posVertical == 1)
            {
                switch (posHorizontal)
                {
                    case 0:
                        m_Bitmap.SetLeftHighlighted(1);
                        break;
                    case 1:
                        m_Bitmap.SetMidHighlighted(1);
                        break;
                    case 2:
                        m_Bitmap.SetRightHighlighted(1);
                        break;
                    default:
                        break;
                }
            }
            else
            {
                switch (posVertical)
                {
                    case 0:
                        m_Bitmap.SetTopHighlighted(1);
                        break;
                    case 2:
                        m_Bitmap.SetBottomHighlighted(1);
                        break;
                    default:
                        break;
                }
            }
        }

        internal void CalcEchoScale(LANTAVIA.Libraries.TrendLib.CRectEx curveRect, System.Int32 posVertical,
                                               System.Int32 posHorizontal)
        {
            // isXYPos is true when the target group is the left or the right group.
            bool isXYPos = ((m_NewPosition.GetGroup() == CScalePosition.eScaleGroup.sgLeft)
                || (m_NewPosition.GetGroup() == CScalePosition.eScaleGroup.sgRight));

            CTrendXYScale xys = m_pScaleList.GetXYScale(0);

            // isXOnly means the dragged scale is the one held by x/y scale 0; isTopBottomDest
            // means the destination is.
            bool isXOnly = false;
            if (xys != null)
                isXOnly = (xys.GetScale() == m_pScale);

            bool isTopBottomDest = false;
            if (xys != null)
                isTopBottomDest = (xys.GetScale() != null) && (xys.GetScale() == m_pDestScale);

            CScalePosition.eScaleGroup index = CScalePosition.eScaleGroup.sgInvalid;
            short usIndex = 0;
            short group = 0;

            CScalePosition pos = new CScalePosition();

            // Without a destination (curve area), pos stays a newly created CScalePosition, and
            // isTopBottomDest is false.
            if (m_pDestScale != null)
            {
                pos = m_pDestScale.GetPosition();
                pos.GetViewPosition(ref index, ref usIndex, ref group);
            }

            bool isHorzDest = (pos.IsHorizontal() || isTopBottomDest);

            // From here pos describes the dragged scale, not the destination.
            pos = m_pScale.GetPosition();
            pos.GetViewPosition(ref index, ref usIndex, ref group);
            bool isSameVertCol = m_NewPosition.IsSameVertCol(m_pScale.GetPosition());

            // All -1 means no preview; every branch that has nothing to show keeps or restores
            // this value.
            m_EchoRect = new CRectEx(-1, -1, -1, -1);

            // Middle row: a vertical source, or the scale held by x/y scale 0, over a
            // non-horizontal destination gets a column-sized echo centered on the left or right
            // edge of m_BitmapRect; other combinations show none.
            if (posVertical == 1)
            {
                if ((pos.IsVertical() || isXOnly) && (!isHorzDest))
                {
                    m_EchoRect = GetYScaleUniformSize(curveRect);

                    switch (posHorizontal)
                    {
                        case 0:
                            // GetYScaleUniformSize returns Left 0, so this centers the echo on the
                            // bitmap rect's left edge; width 40 and Left 100 give 80..120.
                            m_EchoRect.Offset(m_BitmapRect.Left - m_EchoRect.Width / 2, 0);
                            break;
                        case 1:
                            // The center cell means merge, which has no preview.
                            m_EchoRect = new CRectEx(-1, -1, -1, -1);
                            break;
                        case 2:
                            m_EchoRect.Offset(m_BitmapRect.Right - m_EchoRect.Width / 2, 0);
                            break;
                        default:
                            break;
                    }
                }
            }
            else
            {
                // The top and bottom rows use a row-sized echo taken from the first scale found in
                // the first or bottom view group.
                m_EchoRect = GetXScaleUniformSize(curveRect);
                CTrendScale xScale = m_pScaleList.GetXScale(0);

                // For a vertical source while x scale 0 is not shared, neither the curve area nor
                // the top and bottom rows show an echo.
                if (pos.IsVertical() && (!xScale.GetShared())
                    && (m_bCurvePos || posVertical == 0 || posVertical == 2))
                {
                    m_EchoRect = new CRectEx(-1, -1, -1, -1);
                }
                else
                {
                    switch (posVertical)
                    {
                        case 0:
                            // The echo from GetXScaleUniformSize starts at Top 0, so this centers
                            // it on the bitmap rect's top edge; height 30 and Top 200 give
                            // 185..215.
                            if (m_bCurvePos)
                                m_EchoRect.Offset(0, m_BitmapRect.Top - m_EchoRect.Height / 2);
                            else if (isXYPos)
                            {
                                // For a left or right target group, the echo is the bitmap rect
                                // itself, cut to its upper half unless the target is in the
                                // source's own vertical column.
                                m_EchoRect = m_BitmapRect;
                                if (!isSameVertCol)
                                    m_EchoRect.Bottom -= m_BitmapRect.Height / 2;
                            }
                            else
                                m_EchoRect.Offset(0, m_BitmapRect.Top - m_EchoRect.Height / 2);
                            break;
                        case 2:
                            if (m_bCurvePos)
                                m_EchoRect.Offset(0, m_BitmapRect.Bottom - m_EchoRect.Height / 2);
                            else if (isXYPos)
                            {
                                // The lower half of the bitmap rect, or the whole of it when the
                                // target shares the source's vertical column.
                                m_EchoRect = m_BitmapRect;
                                if (!isSameVertCol)
                                    m_EchoRect.Top += m_BitmapRect.Height / 2;
                            }
                            else
                                m_EchoRect.Offset(0, m_BitmapRect.Top + m_EchoRect.Height / 2);
                            break;
                        default:
                            break;
                    } //switch (posVertical)
                }
            }
        }

        // Gets uniformed size for x scales
        internal LANTAVIA.Libraries.TrendLib.CRectEx GetXScaleUniformSize(LANTAVIA.Libraries.TrendLib.CRectEx curveRect)
        {
            // Copies the left, right and height of the first scale in the first or bottom view
            // group. The result has Top 0, so callers offset it vertically, and it stays all zero
            // when no such scale exists.
            LANTAVIA.Libraries.TrendLib.CRectEx rectOrgMargin = new LANTAVIA.Libraries.TrendLib.CRectEx(0, 0, 0, 0);
            LANTAVIA.Libraries.TrendLib.CRectEx rectLMargin = new LANTAVIA.Libraries.TrendLib.CRectEx(0, 0, 0, 0);
            LANTAVIA.Libraries.TrendLib.CRectEx rectRMargin = new LANTAVIA.Libraries.TrendLib.CRectEx(0, 0, 0, 0);

            CTrendScale pScale;
            CScalePosition position;
            CScalePosition.eScaleGroup index = CScalePosition.eScaleGroup.sgInvalid;
            short usIndex = 0;
            short group = 0;
            int i;

            for (i = 0; i < m_pScaleList.GetCount(); i++)
            {
                pScale = m_pScaleList.GetScale(i);
                position = pScale.GetPosition();
                position.GetViewPosition(ref index, ref usIndex, ref group);

                if ((index == CScalePosition.eScaleGroup.sgFirst) || (index == CScalePosition.eScaleGroup.sgBottom))
                {
                    CScaleRegion pRegion = pScale.GetRegion();
                    // Setting i to the count ends the loop after the first match.
                    i = m_pScaleList.GetCount();

                    rectOrgMargin.Left = pRegion.Left;
                    rectOrgMargin.Right = pRegion.Right;
                    rectOrgMargin.Bottom = pRegion.Height;
                }
            }
            return (rectOrgMargin.Clone());
        }
        // Gets uniformed size for y scales
        internal LANTAVIA.Libraries.TrendLib.CRectEx GetYScaleUniformSize(LANTAVIA.Libraries.TrendLib.CRectEx curveRect)
        {
            // Builds a rect as tall as curveRect plus the left-margin height above and the
            // right-margin height below. It is as wide as the left margin and has Left 0, so
            // callers offset it horizontally.
            LANTAVIA.Libraries.TrendLib.CRectEx rectLMargin = new LANTAVIA.Libraries.TrendLib.CRectEx(0, 0, 0, 0);
            LANTAVIA.Libraries.TrendLib.CRectEx rectRMargin = new LANTAVIA.Libraries.TrendLib.CRectEx(0, 0, 0, 0);

            CTrendScale pScale;
            CScalePosition position;
            CScalePosition.eScaleGroup index = CScalePosition.eScaleGroup.sgInvalid;

            short usIndex = 0;
            short group = 0;
            int i;
            short posInCol;
            int maxRect = 0;

            // Stops once a left margin (bit 1) and a right margin (bit 2) have both been taken
            // from left or right group scales, so maxRect reaches 3; the posInCol bits decide
            // which margins of each scale count.
            for (i = 0; i < m_pScaleList.GetCount() && maxRect != 3; i++)
            {

                pScale = m_pScaleList.GetScale(i);
                position = pScale.GetPosition();
                position.GetViewPosition(ref index, ref usIndex, ref group);

                if ((index == CScalePosition.eScaleGroup.sgLeft) || (index == CScalePosition.eScaleGroup.sgRight))
                {
                    CScaleRegion pRegion = pScale.GetRegion();
                    posInCol = position.GetPosInCol();

                    if ((posInCol & 1) > 0)
                    {
                        rectLMargin = pRegion.GetLMarginRectOrigin();
                        maxRect |= 1;
                    }
                    if ((posInCol & 2) > 0)
                    {
                        rectRMargin = pRegion.GetRMarginRectOrigin();
                        maxRect |= 2;
                    }
                }
            }
            // A margin that was never found stays all zero and adds no height.
            LANTAVIA.Libraries.TrendLib.CRectEx rect2 = new LANTAVIA.Libraries.TrendLib.CRectEx(0, 0, 0, 0);
            rect2.Top = curveRect.Top - rectLMargin.Height;
            rect2.Bottom = curveRect.Bottom + rectRMargin.Height;
            rect2.Right = rectLMargin.Width;
            return (rect2.Clone());
        }

        // Gets scale under mouse cursor
        internal CTrendScale GetScale(ref CScalePosition position)
        {
            // Always returns null and leaves position unchanged.
            return (null);
        }

        /// <summary>
        /// Does nothing before Attach. Paints the dragged scale's outline at the pointer plus the
        /// grip offset. Unless the pointer is over the dragged scale itself, it then paints the
        /// arrows in m_BitmapRect and fills m_EchoRect with gray at alpha 80.
        /// </summary>
        internal override void Draw(CTrendGraphics pdc)
        {
            CRectEx echoRect;

            if (m_pScale == null)
                return;

            CScaleRegion regionScale = m_pScale.GetRegion();
            echoRect = regionScale.GetDragEcho();

            // Example: grabbed at X 70 with region X 50 gives offset -20, so with the pointer at
            // 100 the outline starts at X 80.
            Point point = new Point((int)(this.m_Point.X + (int)m_OffPoint.X), (int)(this.m_Point.Y+ (int)m_OffPoint.Y));
            echoRect.MoveTo(point);

            Pen pen = new Pen(Color.FromArgb(128,128, 128));
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot;
            pdc.DrawRectangle(pen, echoRect.CloneAsRectangle());

            // When m_pDestScale is null (curve area or empty space), the arrows and the echo are
            // still drawn.
            if (m_pDestScale != m_pScale)
            {
                // Bitmaps
                m_Bitmap.DrawInRect(pdc.GetDC(), m_BitmapRect);

                // Echo
                System.Drawing.SolidBrush brush = new SolidBrush(Color.FromArgb(80, 128, 128, 128));
                pdc.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.GammaCorrected;
                pdc.FillRectangle(brush, m_EchoRect.CloneAsRectangle());
            }
        }

        // Called to cancel action
        internal bool Cancel()
        {
            // Drops nothing; it only ends the drag.
            this.Detach();
            return (true);
        }

        /// <summary>
        /// Refuses a second drag while one is active, and refuses a scale that is not interactive;
        /// pScale must not be null.
        /// </summary>
        internal override bool Attach(Point point, ref CTrendScale pScale, uint releaseKey)
        {
            if ((m_pScale != null) ||
                (!pScale.GetInteractive()))
                return (false);

            this.m_pScale = pScale;

            m_Point = point;
            this.m_MouseHandler.SetRelease(releaseKey);

            CScaleRegion pRegion = pScale.GetRegion();
            // Offset from the pointer to the region's top-left corner, which Draw uses to keep the
            // grip point.
            this.m_OffPoint.X = pRegion.X - point.X;
            this.m_OffPoint.Y = pRegion.Y - point.Y;
            this.m_Rect = pRegion;
            LANTAVIA.Libraries.TrendLib.CRectEx pRect = new LANTAVIA.Libraries.TrendLib.CRectEx(0, 0, 0, 0);
            // The echo starts as an all-zero rect until the first Move.
            this.m_EchoRect = pRect;
            return (true);
        }

        /// <summary>
        /// Returns false while CMouseHandler.IsMouseKey reports the key state as a mouse key, and
        /// the drag continues. Otherwise the drop is applied only when the list accepts
        /// m_NewPosition and the last Move marked it possible. In every case the position change is
        /// reported and the drag ends.
        /// </summary>
        internal override bool Detach(uint keyState, Point point)
        {
            if (CMouseHandler.IsMouseKey(keyState))
                return (false);

            if (m_pScale == null)
                return (false);

            if ((m_pScaleList.IsValidPosition(m_pScale, m_NewPosition)) && (m_bMovePossible))
            {
                m_pScale.SetDragDrop(false);

                // pos starts as the source position and is replaced by the x/y origin position
                // when the source is the scale held by x/y scale 0.
                CScalePosition pos = m_pScale.GetPosition();
                CTrendXYScale pXYScale = m_pScaleList.GetXYScale(0);

                // if x/y source coordintate system 
                if ((pXYScale != null) && (pXYScale.GetScale() == m_pScale))
                {
                    // remember pos of the untouched scale
                    pos = pXYScale.GetOriginPosition();

                    // The dragged scale goes back to its stored origin first, and x/y scale 0 is
                    // switched off.
                    m_pScaleList.MoveScale(ref m_pScale, ref pos, true, true);
                    pXYScale.Deactivate();
                }

                // if x or y source coordintate system and dest y or x
                if (m_NewPosition.IsHorizontal() && pos.IsVertical())
                {
                    // A vertical scale is being dropped on a horizontal position, so any scale
                    // still held by x/y scale 0 first returns to its origin.
                    if ((pXYScale != null) && (pXYScale.GetScale() != null))
                    {
                        CTrendScale pXYSc = pXYScale.GetScale();
                        CScalePosition cpos = pXYScale.GetOriginPosition().GetClone();
                        m_pScaleList.MoveScale(ref pXYSc, ref cpos, true, true);
                        pXYScale.Deactivate();
                    }
                    // The dragged scale then becomes the scale of m_CurXYScale, which is stored as
                    // x/y scale 0.
                    m_CurXYScale.Activate(m_pScale);

                    m_pScaleList.SetXYScale(0, m_CurXYScale);
                }
                // A merge scale, set by Move for the center cell, takes priority over a move and
                // is cleared once merged.
                if (m_pScale.GetMergeScale() != null)
                {
                    m_pScale.ScaleMerge();
                    m_pScale.SetMergeScale(null);
                }
                else
                {
                    m_pScaleList.MoveScale(ref m_pScale, ref m_NewPosition, m_bMoveToFirst, m_bMoveBetween);
                }

                // Lays out all scales again after the move or merge.
                m_pScaleList.ArrangeScales();
            }
            // Runs whether or not a drop happened, before the drag is ended.
            m_pScale.ScalePosChanged();

            this.Detach();

            base.Detach();

            return (true);
        }

        /// <summary>
        /// Called on each pointer move while attached; it returns true once a scale is attached,
        /// even when no drop is possible.
        /// </summary>
        internal override bool Move(uint keyState, Point point, LANTAVIA.Libraries.TrendLib.CRectEx rect)
        {
            if (m_pScale == null)
                return false;


            // The merge choice is cleared first, so it survives only when this move ends on a
            // center cell.
            m_pScale.SetMergeScale(null);

            LANTAVIA.Libraries.TrendLib.CRectEx sourceRect = new LANTAVIA.Libraries.TrendLib.CRectEx(rect);
            m_pScale.SetDragDrop(true);

            bool isCurveDest = false;
            m_pDestScale = null;
            m_Point = point;

            LANTAVIA.Libraries.TrendLib.CRectEx destRect = new LANTAVIA.Libraries.TrendLib.CRectEx(m_pScale.GetRegion());

            // Destination test order: the curve area rect comes first, then the dragged scale's
            // own region, then DragHitTest over the list. Over its own region, SetScaleInsertPos
            // later rejects the drop.
            if (sourceRect.PtInRect(point))
            {
                destRect = new LANTAVIA.Libraries.TrendLib.CRectEx(sourceRect);
                isCurveDest = true;
            }
            else if (destRect.PtInRect(point))
                m_pDestScale = m_pScale;
            else
            {
                bool bModified = false;
                m_pDestScale = m_pScaleList.DragHitTest(point,m_pScale, ref bModified);
                if (m_pDestScale != null)
                {
                    destRect = new LANTAVIA.Libraries.TrendLib.CRectEx(m_pDestScale.GetRegion());
                }
            }

            // m_BitmapRect is the area where the arrows are drawn and the 3x3 grid is computed.
            m_BitmapRect = destRect;

            // enlarge dest bitmap area from y scale to the second margin down or up
            if (m_pDestScale != null && m_pDestScale.GetScClass() == CTrendScale.eClass.yScale)
            {
                // Applies only to y destinations other than the scale held by x/y scale 0. Top
                // moves down by one margin height and Bottom up by the other, with the two margins
                // swapped for a vertical position.
                CTrendXYScale xys = m_pScaleList.GetXYScale(0);
                if (xys == null || xys.GetScale() != m_pDestScale)
                {
                    CScaleRegion pRegion = m_pDestScale.GetRegion();
                    CScalePosition position = m_pDestScale.GetPosition();

                    LANTAVIA.Libraries.TrendLib.CRectEx lRect = pRegion.GetLMarginRectOrigin();
                    LANTAVIA.Libraries.TrendLib.CRectEx rRect = pRegion.GetRMarginRectOrigin();

                    if (position.IsVertical())
                    {
                        lRect = rRect;
                        rRect = pRegion.GetLMarginRectOrigin();
                    }

                    m_BitmapRect.Top += rRect.Height;
                    m_BitmapRect.Bottom -= lRect.Height;
                }
            }

            // Reset on each move; only an accepted insert position sets it again.
            m_bMovePossible = false;

            // Order matters: SetScaleInsertPos resets the bitmaps and sets m_NewPosition and
            // m_bCurvePos, CalcInsertPos reads those, SetHighlighted relies on the reset, and
            // CalcEchoScale uses the final m_NewPosition.
            if (SetScaleInsertPos(m_pScale, m_pDestScale, isCurveDest))
            {
                System.Int32 posVertical = 0;
                System.Int32 posHorizontal = 0;
                CalcInsertPos(point, ref posVertical, ref posHorizontal);
                SetHighlighted(posVertical, posHorizontal);
                CalcEchoScale(sourceRect, posVertical, posHorizontal);

                m_bMovePossible = true;

                // On the center cell the destination becomes the merge scale, which Detach merges
                // instead of moving; over the curve area m_pDestScale is null, so no merge is set.
                if (posVertical == 1 && posHorizontal == 1)
                    m_pScale.SetMergeScale(m_pDestScale);
            }

            return true;
        }


    }   // class CScaleDragHandler

}

using System;
using System.Drawing;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace LANTAVIA.Libraries.TrendLib
{
    /// <summary>C# Class for CTrendObiator</summary>
    internal partial class CTrendObiator : CObservable
    {
        #region Destuctor
        internal void Dispose()
        {
        }
        #endregion

        internal enum eEventId
        {
            idObiator = CEventData.USER_EVENTS,
            idCreating = idObiator + 1,
            idPopup = idObiator + 2,
            idSelecting = idObiator + 3,
            idAction = idObiator + 4,
            idDeleting = idObiator + 5,
            idRepaint = idObiator + 6,
            idHidden = idObiator + 7,
            idHovering = idObiator + 8
        }

        #region Public methods
        /// <summary>This function may be used to achieve popup menu information about a specific object.</summary>
        /// <remarks>If this function returns TV_INVALID that means the object cannot return a specific popup menu. Otherwise it returns a popup <see cref="resourceid">resource id</see></remarks>
        internal int GetPopupMenu() { return TVDefaults.TV_INVALID; }

        /// <summary>This function must be implemented by all derived classes Returns the type of the object, e.g. "type-casting" them into CliTrendObiator.</summary>
        /// <returns>The method returns <see cref="EnumInteractionObiators">eCurveObiator</see> of the object.</returns>
        internal virtual int GetObiatorType() { return (int)EnumInteractionObiators.eForeignObiator; }
        #endregion

        #region Protected methods
        protected internal CTrendObiator(int id)
        {
            m_Id = id;
            m_Visible = -1;
            m_ViewPosition = TVDefaults.TV_INVALID;
        }
        #endregion

        #region Private methods
        #region Beschreibung
        /// <summary>
        /// Represents the procedure that has to be processed when a specific object was selected by the user.
        /// This method has to be implemented to reflect an object's reaction on the selecting.
        /// </summary>
        /// <param name = "selecting:"><b> true</b> specifies that the object <b>is selected</b>, <b> false</b> specifies that the object <b>is no longer selected</b>.</param>
        #endregion
        protected internal virtual void OnObiatorSelecting(bool selecting)
        {
        }

        #region Beschreibung
        /// <summary>
        /// Represents the procedure that has to be processed when a specific object was double-clicked by the user.
        /// This method has to be implemented to reflect an object's reaction.
        /// </summary>
        /// <param name = "obiator:"><see cref = "CTrendObiator">Object</see> which has been double-clicked.</param>
        /// <param name = "point:">Physical coordinates of the double-click.</param>
        #endregion
        protected internal virtual void OnObiatorAction(ref CTrendObiator obiator, ref Point point)
        {
        }

        #region Beschreibung
        /// <summary>
        /// Checks, whether the <see cref="point">point</see> is contained in the area spanned by the object.
        /// </summary>
        /// <param name = "point:">Point which is to be checked.</param>
        /// <return>If the point is contained in the area spanned by the object, <b> true</b> is returned, <b> false</b> otherwise.</return>
        #endregion
        protected internal virtual bool PtInObiator(ref Point point)
        {
            return false;
        }

        internal virtual void DisplayObiator(ref CTrendGraphics pdc, ref CRect paintRectlptr) { }

        #region Beschreibung
        /// <summary>
        /// Private method which may only be called by the <see cref = "CTVData">CTVData</see> object. It handles the general operation in case a object receives the "Show yourself"-event.
        /// </summary>
        /// <param name = "visible:">Indicates, if the object is <b> shown</b> or <b> hidden</b>.</param>
        #endregion
        protected internal virtual void OnObiatorShowYourself(bool visible) { }

        #region Beschreibung
        /// <summary>
        /// Private method which may only be called by the <see cref = "CTVData">CTVData</see> object. It handles the general operation in case a object receives the "Drag yourself"-event.
        /// </summary>
        #endregion
        protected internal virtual void OnObiatorDragYourself(ref Point pt) { }

        #region Beschreibung
        /// <summary>
        /// Private method which may only be called by the CTVData object. It handles the general operation in case a object receives the "Release curve"-event.
        /// </summary>
        #endregion
        internal virtual void OnCurveRelease() { }

        internal virtual void OnDrawCurve(ref CTrendGraphics pdc) { }
        internal virtual void OnSetCurve() { }
        internal virtual void OnDrawGrid(ref CTrendGraphics pdc) { }
        internal virtual void OnSetGrid() { }

        #region Beschreibung
        /// <summary>This private method ought to be overridden by all objects of this type. It may cause the object to call a dialog in order to modify the object's properties.</summary>
        #endregion
        internal bool VisualProperties()
        {
            return false;
        }

        #region Beschreibung
        /// <summary>
        /// Represents the procedure that has to be processed when a specific object was selected by the user. 
        /// This method has to be implemented reflect an object's reaction.
        /// </summary>
        /// <param name = "point:">Physical coordinates of the double-click.</param>
        /// <return>Method should return <b> true</b> if it processes the double-click event. Thus all other objects will ignore this event.</return>
        #endregion
        protected internal virtual bool OnDoubleClick(ref Point point)
        {
            return false;
        }
        #endregion
    }
}

using System;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;

using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;

namespace TrendViewer3.Net20
{
	public class CScaleRange : CTrendSubObiator
	{
		//6.2.2.2 Extended Construction
		internal CScaleRange ( ) : base ()
		{
			m_Res = new CVariantValue<double>( 0.001 );
		}
		//6.2.2.3 Extended Destruction
		internal void Dispose ( )
		{
		}
		//6.2.2.4 Extended Operations	

		// Setzt den Wertebereich als Default
		internal void SetDefault ( CVariantValueRange init, CVariantValueRange range )
		{
			// range items are CVariantValues
			m_Range = range;
			m_CurRange = init;
			m_OldCurRange = init;
			m_DataRange.Init( m_Range );
			m_DataRangeMinDefault = m_DataRange.GetMin();
			m_DataRangeMaxDefault = m_DataRange.GetMax();
		}

		// Prueft, ob die Grenzen des Datenbereichs durch die Methoden SetDataMin/SetMax versetzt wurden
		internal bool IsDataRangeDefault ( )
		{
			return m_DataRangeMinDefault == m_DataRange.GetMin() &&
					m_DataRangeMaxDefault == m_DataRange.GetMax();
		}

		// Verschiebt den aktuellen Wertebereich
		internal void MoveCurRange ( CVariantValue<double> value )
		{
			m_CurRange.Move(value);
		}

		// Liefert die Minimumgrenze des aktuellen Wertebereichs
		internal CVariantValue<double> GetCurMin ( )
		{
			return m_CurRange.GetMin();
		}
		
		// Setzt die untere Grenze des Wertebereichs auf den angegebenen Wert. Falls der neue Wertebereich keine
		// sinnvolle Groeße hat, wird ignoriert
		internal void SetCurMin ( CVariantValue<double> value )
		{
			if ( m_CurRange.GetMin() == value )
				return;
			CVariantValueRange range = m_CurRange.Clone();
			range.SetInRangeMin( value, m_Range );
			if ( range.GetDiff() > m_Res )
			{
				m_OldCurRange = m_CurRange.Clone();
				m_CurRange = range;
			}
			Refresh();
		}
		
		// Liefert die Maximumgrenze des aktuellen Wertebereichs
		internal CVariantValue<double> GetCurMax ( )
		{
			return m_CurRange.GetMax();
		}
		
		// Setzt die obere Grenze des Wertebereichs auf den angegebenen Wert. Falls der neue Wertebereich keine
		// sinnvolle Groeße hat, wird ignoriert
		internal void SetCurMax ( CVariantValue<double> value )
		{
			if ( m_CurRange.GetMax() == value )
				return;
			CVariantValueRange range = m_CurRange.Clone();
			range.SetInRangeMax( value, m_Range );
			if ( range.GetDiff() > m_Res )
			{
				m_OldCurRange = m_CurRange.Clone();
				m_CurRange = range;
			}
			Refresh();
		}

		// Liefert den maximalen Wertebereich
		internal CVariantValueRange GetRange ( )
		{
			return m_Range;
		}
		
		// Setzt den maximalen Wertebereich
		internal void SetRange ( CVariantValueRange range )
		{
			if  ( range == m_Range | range.GetDiff() <= m_Res )
				return;
			CVariantValueRange curRange = m_CurRange.Clone();
			curRange.Intersect( range );
			// Sicherstellen, dass 'curRange' sinnvoll ist
			if ( curRange.GetDiff() <= m_Res )
				return;
			m_Range = range.Clone();
			if ( m_CurRange == curRange )
				return;
			m_OldCurRange = m_CurRange.Clone();
			m_CurRange = curRange.Clone();
			Refresh();
		}
		
		// Liefert den aktuellen Wertebereich
		internal CVariantValueRange GetCurRange ( )
		{
			return m_CurRange.Clone();
		}
		
		// Setzt den aktuellen Wertebereich. Falls der neue Wertebereich keine
		// sinnvolle Groeße hat, wird ignoriert. Passt ihn ggfs auf den Gesamtbereich an
		internal void SetCurRange ( CVariantValueRange range )
		{
			if ( range == m_CurRange || range.GetDiff() <= m_Res )
				return;
			CVariantValueRange curRange = m_CurRange.Clone();
			curRange.SetInRange( range, m_Range );
			// Sicherstellen, dass 'curRange' sinnvoll ist
			if ( curRange.GetDiff() <= m_Res )
				return;
			m_OldCurRange = m_CurRange.Clone();
			m_CurRange = curRange.Clone();
			Refresh();
		}

		// Liefert die aktuelle vorherige Wertebereich
		internal CVariantValueRange GetOldCurRange ( )
		{
			return m_OldCurRange;
		}

		// Liefert den Datenwertebereich
		internal CVariantValueRange GetDataRange ( )
		{
			return m_DataRange;
		}

		// Setzt den Datenwertebereich
		internal void SetDataRange ( CVariantValueRange range )
		{
			m_DataRange = range;
		}

		// Liefert den verwendeten Toleranzwert
		internal CVariantValue<double> GetRes ( )
		{
			return m_Res.Clone();
		}
		
		// Setzt den verwendeten Toleranzwert
		internal void SetRes ( CVariantValue<double> value )
		{
			m_Res.SetConvertValue(value);
			//check if current range is still too small
			if ( m_CurRange.GetDiff() < value )
				m_CurRange.SetMax( m_CurRange.GetMax() + value );
			Refresh();
		}

		// Liefert die Differenz des Gesamtwerebereichs
		internal CVariantValue<double> GetRangeDiff ( )
		{
			return m_Range.GetDiff();
		}
		
		// Liefert die Differenz des aktuellen Wertebereichs
		internal CVariantValue<double> GetCurRangeDiff ( )
		{
			return m_CurRange.GetDiff();
		}

		// Liefert die Differenz des Datenbereichs
		internal CVariantValue<double> GetDataRangeDiff ( )
		{
			return ( GetDataMax() - GetDataMin());
		}

		// Liefert die minimale Grenze des aktuellen Wertebereichs als Bruchteil
		internal double GetActualRangeMin ( )
		{
			CVariantValue<double> a = GetCurMin();
			double dA = 0;
			a.GetValue( ref dA );
			CVariantValue<double> b = GetMin();
			double dB = 0;
			b.GetValue( ref dB );
			CVariantValue<double> c = GetRangeDiff();
			double dC = 0;
			c.GetValue( ref dC );
			double pos = ( dA - dB ) / dC;
			return pos;
		}
		
		// Liefert die maximale Grenze des aktuellen Wertebereichs als Bruchteil
		internal double GetActualRangeMax ( )
		{
			CVariantValue<double> a = GetCurMax();
			double dA = 0;
			a.GetValue( ref dA );
			CVariantValue<double> b = GetMax();
			double dB = 0;
			b.GetValue( ref dB );
			CVariantValue<double> c = GetRangeDiff();
			double dC = 0;
			c.GetValue( ref dC );
			double pos = ( dA - dB ) / dC;
			return pos;
		}

		// Liefert die minimale Grenze des Datenbereichs als Bruchteil
		internal double GetDataRangeMin ( )
		{
			CVariantValue<double> a = GetDataMin();
			double dA = 0;
			a.GetValue( ref dA );
			CVariantValue<double> b = GetMin();
			double dB = 0;
			b.GetValue( ref dB );
			CVariantValue<double> c = GetRangeDiff();
			double dC = 0;
			c.GetValue( ref dC );
			double pos = ( dA - dB ) / dC;
			return pos;
		}

		// Liefert die maximale Grenze des Datenbereichs als Bruchteil
		internal double GetDataRangeMax ( )
		{
			CVariantValue<double> a = GetDataMax();
			double dA = 0;
			a.GetValue( ref dA );
			CVariantValue<double> b = GetMax();
			double dB = 0;
			b.GetValue( ref dB );
			CVariantValue<double> c = GetRangeDiff();
			double dC = 0;
			c.GetValue( ref dC );
			double pos = ( dA - dB ) / dC;
			return pos;
		}

		// Liefert die minimale und maximale Grenze des aktuellen Wertebereichs als Bruchteil des Datenbereiches
		internal double GetDataActRangeMin ( )
		{	
			CVariantValue<double> a = GetDataMin();
			double dA = 0;
			a.GetConvertValue( ref dA );
			CVariantValue<double> b = GetActualMin();
			double dB = 0;
			b.GetConvertValue( ref dB );
			CVariantValue<double> c = GetDataRangeDiff();
			double dC = 0;
			c.GetConvertValue( ref dC );
			double pos = ( dB - dA ) / dC;
			return pos;
		}
		
		// Liefert die maximale Grenze des aktuellen Wertebereichs als Bruchteil des Datenbereiches
		internal double GetDataActRangeMax ( )
		{	
			CVariantValue<double> a = GetDataMax();
			double dA = 0;
			a.GetConvertValue( ref dA );
			CVariantValue<double> b = GetActualMax();
			double dB = 0;
			b.GetConvertValue( ref dB );
			CVariantValue<double> c = GetDataRangeDiff();
			double dC = 0;
			c.GetConvertValue( ref dC );
			double pos = ( dB - dA ) / dC;
			return pos;
		}

		// Prueft, ob der angegebene Wert im aktuellen Wertebereich liegt
		internal bool IsInCurRange ( CVariantValue<double> value )
		{
			return m_CurRange.IsInRange( value );
		}
		
		// Stellt sicher, dass der Datenwertebereich sinnvoll ist. Ist er leer, wird er um ein Zehntel
		// des Grenzwerts (bei Null um 1) in beide Richtungen erweitert und dann in den aktuellen
		// Wertebereich uebernommen
		internal void Capture ( )
		{
			CVariantValueRange dataRange = GetDataRange();
			if ( dataRange.IsNull() )
			{
				CVariantValue<double> quantum = dataRange.GetMin();
				double value = 0;
				quantum.GetValue( ref value );
				if ( value == 0 )
					value = 1;
				else
					value *= 0.1;
				quantum.SetValue( value );
				dataRange.SetMin( dataRange.GetMin() - quantum );
				dataRange.SetMax( dataRange.GetMax() + quantum );
			}
			
			SetCurRange( GetDataRange() );
		}

		internal void SetShowOverviewBar ( bool newValue )
		{
		}

		internal bool GetShowOverviewBar ( )
		{
			return true;
		}

		//6.2.2.1 Class Attributes
		CVariantValue<double> m_Res = new CVariantValue<double>((TypeCode)System.TypeCode.Double); // double
		CVariantValueRange m_Range = new CVariantValueRange(); // CVariantValueRange
		CVariantValueRange m_CurRange = new CVariantValueRange(); // CVariantValueRange
		CVariantValueRange m_OldCurRange = new CVariantValueRange(); // CVariantValueRange
		CVariantValueRange m_DataRange = new CVariantValueRange(); // CVariantValueRange
		CVariantValue<double> m_DataRangeMinDefault = new CVariantValue<double>(0); // double
		CVariantValue<double> m_DataRangeMaxDefault = new CVariantValue<double>(0); // double

		//6.2.2.4 Extended Operations

		// -----------------------------------------------------------------
		// method: GetMin		liefert die minimale Grenze des Gesamtwertebereichs
		// -----------------------------------------------------------------
		public CVariantValue<double> GetMin ( )
		{
			return m_Range.GetMin();
		}
		
		// -----------------------------------------------------------------
		// method: SetMin		setzt die minimale Grenze des Gesamtwertebereichs
		// -----------------------------------------------------------------
		public void SetMin ( CVariantValue<double> value )
		{	
			double min = 0;
			value.GetConvertValue( ref min );
			double dmin = 0;
			m_Range.GetMinRaw().GetConvertValue( ref dmin );
			double dmax = 0;
			m_Range.GetMaxRaw().GetConvertValue( ref dmax );
			double dcur_min = 0;
			m_CurRange.GetMinRaw().GetConvertValue( ref dcur_min );
			if ( dmin == min || min >= dmax || min >= dcur_min ) return;
			
			CVariantValueRange range = m_Range.Clone();
			range.SetMinRaw( value );
			if ( range.GetDiff() <= m_Res )
				return;
			
			m_Range = range;
			Refresh();
		}
		
		// -----------------------------------------------------------------
		// method: GetMax		liefert die maximale Grenze des Gesamtwertebereichs
		// -----------------------------------------------------------------
		public CVariantValue<double> GetMax ( )
		{
			return m_Range.GetMax();
		}
		
		// -----------------------------------------------------------------
		// method: SetMax		setzt die maximale Grenze des Gesamtwertebereichs
		// -----------------------------------------------------------------
		public void SetMax ( CVariantValue<double> value )
		{
			double max = 0;
			value.GetConvertValue( ref max );
			double dmin = 0;
			m_Range.GetMinRaw().GetConvertValue( ref dmin );
			double dmax = 0;
			m_Range.GetMaxRaw().GetConvertValue( ref dmax );
			double dcur_max = 0;
			m_CurRange.GetMaxRaw().GetConvertValue( ref dcur_max );
			if ( dmax == max || max <= dmin || max <= dcur_max ) return;

			CVariantValueRange range = m_Range.Clone();
			range.SetMaxRaw( value );
			if ( range.GetDiff() <= m_Res )
				return;

			m_Range = range;
			Refresh();
		}

		// -----------------------------------------------------------------
		// method: GetDataMin	liefert die minimale Grenze des Datenbereichs
		// -----------------------------------------------------------------
		public CVariantValue<double> GetDataMin ( )
		{
			CVariantValue<double> cvalue = m_DataRange.GetMin();
			return cvalue;
		}
		
		// -----------------------------------------------------------------
		// method: SetDataMin	setzt die minimale Grenze des Datenbereiches
		// -----------------------------------------------------------------
		public void SetDataMin ( CVariantValue<double> value )
		{
			double min = 0;
			value.GetConvertValue( ref min );
			double max = 0;
			GetDataMax().GetConvertValue( ref max );
			if ( min >= max ) return;
			m_DataRange.SetMin( value );
		}
		
		// -----------------------------------------------------------------
		// method: GetDataMax	liefert die maximale Grenze des Datenbereichs
		// -----------------------------------------------------------------
		public CVariantValue<double> GetDataMax ( )
		{
			CVariantValue<double> cvalue = m_DataRange.GetMax();
			return cvalue;
		}
		
		// -----------------------------------------------------------------
		// method: SetDataMax	setzt die maximale Grenze des Datenbereichs
		// -----------------------------------------------------------------
		public void SetDataMax ( CVariantValue<double> value )
		{
			if ( value <= GetDataMin() ) return;
			
			m_DataRange.SetMax( value );
		}

		// -----------------------------------------------------------------
		// method: GetActualMin	liefert die minimale Grenze des aktuellen Wertebereichs
		// -----------------------------------------------------------------
		public CVariantValue<double> GetActualMin ( )
		{
			CVariantValue<double> value = GetCurMin();
			return value;

		}
		
		// -----------------------------------------------------------------
		// method: SetActualMin	setzt die minimale Grenze des aktuellen Wertebereichs, durchschneidet evtl die alte max Grenze
		// -----------------------------------------------------------------
		public void SetActualMin ( CVariantValue<double> value )
		{
			ScCurRangeChanged( GetCurRange() );
			double min = 0;
			value.GetConvertValue( ref min );
			double max = 0;
			GetActualMax().GetConvertValue( ref max );
			if ( min >= max ) return;
			
			CVariantValue<double> cvalue = new CVariantValue<double>( value );
			SetCurMin( cvalue );
		}
		
		// -----------------------------------------------------------------
		// method: GetActualMax	liefert die maximale Grenze des aktuellen Wertebereichs
		// -----------------------------------------------------------------
		public CVariantValue<double> GetActualMax ( )
		{
			CVariantValue<double> value = GetCurMax();
			return value;
		}
		
		// -----------------------------------------------------------------
		// method: SetActualMax	setzt die maximale Grenze des aktuellen Wertebereichs, durchschneidet evtl die alte min Grenze
		// -----------------------------------------------------------------
		public void SetActualMax ( CVariantValue<double> value )
		{
			ScCurRangeChanged( GetCurRange() );
			double max = 0;
			value.GetConvertValue( ref max );
			double min = 0;
			GetActualMin().GetConvertValue( ref min );
			if ( max <= min ) return;

			CVariantValue<double> cvalue = new CVariantValue<double>( value );
			SetCurMax( cvalue );
		}

	}
}

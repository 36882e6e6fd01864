namespace TrendViewer3.Net20 {
	public enum enumCurveAuxLine {
		crvAuxLineFirst = 0,
		crvAuxLineSecond
	};
	
	public enum enumCurveSymbols {
        tcInvalid = -1,
		tcTriangle = 0,
		tcQuad,
		tcRhomb,
		tcOct,
		tcCross,
		tcX,
		tcDCross,
		tcQuadCross,
		tcQuadX,
		tcRhombCross,
		tcOctCross,
		tcOctX,
		tcLast = tcOctX,
		tcUserDefined
	};
	
	public enum enumCurveTypes {
        tcInvalid = -1,
        tcLinear = 0,
		tcStepsRight,
		tcStepsMiddle,
		tcStepsLeft,
		tcBinary
	};
	
	public enum enumCurves {
		cnCurve1 = 0,
		cnCurve2,
		cnCurve3,
		cnCurve4,
		cnCurve5,
		cnCurve6,
        cnCurve7,
        cnCurve8,
        cnCurve9,
        cnCurve10,

        cnCurveMax = 511
    };

    public enum enumAuxLineTyp {
        tlInvalid = -1,
        tlClassic = 0,
        tlGrid = 1
    }

    public enum enumScaleTypes {
        tsInvalid = -1,
        tsDecimal = 0,
        tsAngle,
        tsLogarithmic,
        tsTime
    }


    public enum enumScaleGroup {
        sgTop = 0 ,
        sgBottom,
        sgLeft,
        sgRight
    }

    public enum enumTrendZoom {
        
        tzNoZoom = 0,

        /// <summary>
        /// Select zoom area by a retangle
        /// </summary>
        tzZoom = 1,

        /// <summary>
        /// Select zoom area by a polygon
        /// </summary>
        tzLassoZoom = 2
    }

    public enum enumMouseCursor {

        mcUnknown   = -1,
        mcDefault   = 0,

        //Trend
        mcTrans     = 1,

        mcRulerVert = 2,
        mcRulerHoriz,
        mcCurveRulerVert,
        mcCurveRulerHoriz,
        mcAuxline,
        mcCurve,
        mcCurvePoint,

        //Scale
        mcScaleL    = 9,
        mcScaleR    ,
        mcScaleB    ,
        mcSize      ,

        mcTrendL    = 13,
        mcTrendR    ,
        mcTrendB    ,
        mcLast      = mcTrendB
    }

    public enum enumMargins {
        rmLeft = 0,
        rmTop,
        rmRight,
        rmBottom
    }

    public enum enumRulerStyle {
        rsNoRuler = 0,

        //verticaler Nulllinie
        rsVerticalRuler,

        //horizontal Nulllinie
        rsHorizontalRuler,

        //verticaler und horizontaler Nulllinie
        rsCrosshair
    }

    public enum enumPrintLegendStyles {

        /// <summary>
        /// No Legend
        /// </summary>
        plNoLegend = -1,

        /// <summary>
        /// Left 
        /// </summary>
        plLeft,

        /// <summary>
        /// Top 
        /// </summary>
        plTop,

        /// <summary>
        /// Right 
        /// </summary>
        plRight,

        /// <summary>
        /// Bottom 
        /// </summary>
        plBottom,
    }

    public enum enumStripChartsStyle {

        scNoStripCharts = 0,

        /// <summary>
        /// Left side of curve
        /// </summary>
        scLeftSide,

        /// <summary>
        /// Right side of curve
        /// </summary>
        scRigthSide,

        /// <summary>
        /// Both sides of curve
        /// </summary>
        scBothSides
    }

    public enum enumTextAlign {
        taCenter = 0,
        taLeft,
        taRight
    }

    public enum enumCurveButtons {
        cbNone = 0,
        cbTop,
        cbScale
    }
}

/*
 * Supplies the format strings and grid steps for scale, legend and tooltip text, chosen by how
 * wide a value range is, for five kinds of scale: absolute time, interval time, decimal,
 * logarithmic and angle. Each kind is a singleton list built on CFormatList. Its Config clears the
 * list and tries to read entries from a TVFormat.xml file. If that read fails, it builds entries
 * from the matching static table in CFormatObject, and in both cases it then sorts the entries by
 * range value. Subclasses supply the parsing of range strings, the XML element name they accept
 * and their built-in table; callers get a list through Exemplar, call Config once, then ask
 * GetFormatString for the entry that fits a range.
 */
using System;
using System.IO;
using System.Collections.Generic;

using System.Xml;
using System.Windows.Forms;

namespace TrendViewer3.Net20
{
    //=========================================================================
    //
    //! \class	CFormatObject
    //
    //=========================================================================
    internal class CFormatObject
    {

        //---------------------------------------------------------------------
        // class constant
        //---------------------------------------------------------------------
        internal const string FILE_NAME = "TVFormat";
        /// <summary>
        /// Load joins FILE_NAME and FILE_EXT into "TVFormat.xml" with no directory, so the file is
        /// looked up relative to the process's current working directory.
        /// </summary>
        internal const string FILE_EXT = ".xml";


        //---------------------------------------------------------------------
        // class variables
        //---------------------------------------------------------------------
        internal double rangeValue;
        /// <summary>
        /// rangeValue and mainGrid hold numbers produced by the owning list's FormatRangeValue, so
        /// their unit depends on the list: days for the time lists ("06:00:00" becomes 0.25) and
        /// the plain parsed number for the decimal, log and angle lists. GetFormatString compares
        /// requests against rangeValue and hands mainGrid back unchanged.
        /// </summary>
        internal double mainGrid;
        /// <summary>
        /// Config and Load both fill it in the same order (scale at index 0, legend at 1, tooltip
        /// at 2), so the eTypes values can index it directly in GetFormatString.
        /// </summary>
        internal List<string> formatString = new List<string>();

        //---------------------------------------------------------------------
        // Standard-Formate
        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        // Zeitstempel
        //---------------------------------------------------------------------
        internal static s_FormatInfo[] scaleTimeStr = 
        {
   	        new s_FormatInfo( "365",		"30",		        "{0:dd.MM.}",               "{0:yyyy}",		    "{0:dd.MM.yyyy}"),		//	Format365day	
            new s_FormatInfo( "123",		"30",		        "{0:dd.MM.}",               "{0:dd.MM.yy}",		"{0:dd.MM.yyyy}"),		//	Format123day	
            new s_FormatInfo( "30",		    "7",		        "{0:dd.MM.}",               "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm}"),	//	Format30day		
            new s_FormatInfo( "14",		    "2",		        "{0:dd.MM.}",               "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm}"),	//  Format2day		
            new s_FormatInfo( "2",		    "1",		        "{0:dd.MM.}",               "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm}"),	//	Format1day		
            new s_FormatInfo( "1",		    "06:00:00",		    "{0:HH:mm}",                "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format6hour		
            new s_FormatInfo( "06:00:00",	"01:00:00",		    "{0:HH:mm}",                "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format1hour		
            new s_FormatInfo( "02:00:00",	"00:30:00",		    "{0:HH:mm}",                "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format30min		
            new s_FormatInfo( "01:00:00",	"00:15:00",		    "{0:HH:mm}",                "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format15min		
            new s_FormatInfo( "00:30:00",	"00:10:00",		    "{0:HH:mm}",                "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format10min		
            new s_FormatInfo( "00:20:00",	"00:05:00",		    "{0:HH:mm}",                "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format5min		
            new s_FormatInfo( "00:10:00",	"00:02:00",		    "{0:HH:mm}",                "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format2min		
            new s_FormatInfo( "00:05:00",	"00:01:00",		    "{0:HH:mm}",                "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format1min		
            new s_FormatInfo( "00:02:00",	"00:00:30",		    "{0:HH:mm:ss}",	            "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format30Sek		
            new s_FormatInfo( "00:00:30",	"00:00:10",		    "{0:HH:mm:ss}",	            "{0:dd.MM.yy}",		"{0:dd.MM.yyyy HH:mm:ss}"),	//	Format10Sek		
            new s_FormatInfo( "00:00:20",	"00:00:05",		    "{0:ss.ms}",                "{0:dd.MM.yy HH:mm:ss}","{0:dd.MM.yyyy HH:mm:ss.ms}"),	// Format5Sek		
            new s_FormatInfo( "00:00:10",	"00:00:02",		    "{0:ss.ms}",                "{0:dd.MM.yy HH:mm:ss}","{0:dd.MM.yyyy HH:mm:ss.ms}"),	// Format2Sek		
            new s_FormatInfo( "00:00:05",	"00:00:01",		    "{0:ss.ms}",                "{0:dd.MM.yy HH:mm:ss}","{0:dd.MM.yyyy HH:mm:ss.ms}"),	// Format1Sek		
            new s_FormatInfo( "00:00:02",	"00:00:00.500",	    "{0:ss.ms}",                "{0:dd.MM.yy HH:mm:ss}","{0:dd.MM.yyyy HH:mm:ss.ms}"),	// Format500ms	
            new s_FormatInfo( "00:00:00.500","00:00:00.100",	"{0:ss.ms}",                "{0:dd.MM.yy HH:mm:ss}","{0:dd.MM.yyyy HH:mm:ss.ms}"),	// Format100ms	
            new s_FormatInfo( "00:00:00.100","00:00:00.050",	"{0:ss.ms}",                "{0:dd.MM.yy HH:mm:ss}","{0:dd.MM.yyyy HH:mm:ss.ms}"),	// Format50ms		
            new s_FormatInfo( "00:00:00.050","00:00:00.010",	"{0:ss.ms}",                "{0:dd.MM.yy HH:mm:ss}","{0:dd.MM.yyyy HH:mm:ss.ms}"),	// Format10ms		
            new s_FormatInfo( "00:00:00.010","00:00:00.005",	"{0:ss.ms}",                "{0:dd.MM.yy HH:mm:ss}","{0:dd.MM.yyyy HH:mm:ss.ms}")	// Format5ms		
        };
        //---------------------------------------------------------------------
        // Intervall-Zeit
        //---------------------------------------------------------------------
        internal static s_FormatInfo[] scaleITimeStr = 
        {
   	        new s_FormatInfo( "365",		"30",		        "ddd",			        "ddd",		        "ddd"),					//	ScIT_Format365d	
            new s_FormatInfo( "123",		"30",		        "ddd",			        "ddd",		        "dddHHh"),				//	ScIT_Format123d	
            new s_FormatInfo( "30",		    "7",		        "ddd",			        "ddd",		        "dddHHh"),				//	ScIT_Format30d		
            new s_FormatInfo( "14",		    "2",		        "dddHHh",		        "dddHHh",	        "dddHHhmm'"),			//  ScIT_Format2d		
            new s_FormatInfo( "2",		    "12:00:00",		    "dddHHh",		        "dddHHh",	        "dddHHhmm'"),	        //	ScIT_Format1d		
            new s_FormatInfo( "1",		    "06:00:00",		    "dddHHh",		        "dddHHh",	        "dddHHhmm'"),	        //	ScIT_Format6h		
            new s_FormatInfo( "06:00:00",	"01:00:00",		    "dddHHh",		        "dddHHh",	        "dddHHhmm'"),	        //	ScIT_Format1h		
            new s_FormatInfo( "01:00:00",	"00:30:00",		    "HHhmm'",		        "dddHHhmm'",        "dddHHhmm'"),	        //	ScIT_Format30m		
            new s_FormatInfo( "00:30:00",	"00:10:00",		    "mm'",			        "dddHHhmm'",        "dddHHhmm"),	        //	ScIT_Format10m		
            new s_FormatInfo( "00:15:00",	"00:02:00",		    "mm'",			        "dddHHhmm'",        "dddHHhmm'"),	        //	ScIT_Format5m		
            new s_FormatInfo( "00:05:00",	"00:01:00",		    "mm'ss\"",		        "dddHHhmm'",        "dddHHhmm'ss\""),		//	ScIT_Format2m		
            new s_FormatInfo( "00:02:00",	"00:00:30",		    "mm'ss\"",		        "dddHHhmm'",        "dddHHhmm'ss\""),		//	ScIT_Format1m		
            new s_FormatInfo( "00:00:30",	"00:00:10",		    "mm'ss\"",		        "dddHHhmm'",        "HHhmm'ss\""),		//	ScIT_Format30Sek	
            new s_FormatInfo( "00:00:10",	"00:00:02",		    "mm'ss\"",		        "dddHHhmm'",        "HHhmm'ss\""),		//	ScIT_Format10Sek	
            new s_FormatInfo( "00:00:05",	"00:00:01",		    "ss.ms\"",		        "dddHHhmm'",        "HHhmm'ss.ms\""),		//	ScIT_Format5Sek		
            new s_FormatInfo( "00:00:02",	"00:00:00.500",	    "ss.ms\"",		        "dddHHhmm'",        "HHhmm'ss.ms\""),		//	ScIT_Format2Sek		
            new s_FormatInfo( "00:00:00.500","00:00:00.100",	"ss.ms\"",		        "dddHHhmm'",        "HHhmm'ss.ms\""),		//	ScIT_Format1Sek		
            new s_FormatInfo( "00:00:00.100","00:00:00.050",	"ss.ms\"",		        "dddHHhmm'",        "HHhmm'ss.ms\""),		//	ScIT_Format500ms	
            new s_FormatInfo( "00:00:00.050","00:00:00.010",	"ss.ms\"",		        "dddHHhmm'",        "HHhmm'ss.ms\""),		//	ScIT_Format100ms	
            new s_FormatInfo( "00:00:00.010","00:00:00.005",	"ss.ms\"",		        "dddHHhmm'",        "HHhmm'ss.ms\"")		//	ScIT_Format50ms		
        };
        //---------------------------------------------------------------------
        // Dezimal-Zahl
        //---------------------------------------------------------------------
        internal static s_FormatInfo[] scaleDecimalStr = 
        {
            new s_FormatInfo( "10100000.0",	"2000000.0",		"{0:00e+0}",	"",		"{0:0.0}"),
            new s_FormatInfo( "5050000.0",	"1000000.0",		"{0:00e+0}",	"",		"{0:0.0}"),
            new s_FormatInfo( "2020000.0",	"500000.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "1010000.0",	"200000.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "505000.0",	"100000.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "202000.0",	"50000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "101000.0",	"20000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "50500.0",	"10000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "20200.0",	"5000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "10100.0",	"2000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "5050.0",	"1000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "2020.0",	"500.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "1010.0",	"200.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "505.0",	"100.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "202.0",	"50.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "101.0",	"20.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "50.5",  "10.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "20.21",	"5.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "10.1",	"2.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "5.05",	"1.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "2.02",	"0.5",		"{0:0.0}",	"",		"{0:0.0}"),
            new s_FormatInfo( "1.01",	"0.2",		"{0:0.0}",	"",		"{0:0.00}"),
            new s_FormatInfo( "0.5",	"0.1",		"{0:0.00}",	"",		"{0:0.000}"),
            new s_FormatInfo( "0.2",	"0.05",		"{0:0.00}",	"",		"{0:0.000}"),
            new s_FormatInfo( "0.1",	"0.02",		"{0:0.00}",	"",		"{0:0.000}"),
            new s_FormatInfo( "0.05",	"0.01",		"{0:0.000}","",		"{0:0.0000}"),
            new s_FormatInfo( "0.02",	"0.005",	"{0:0.000}","",		"{0:0.0000}"),
            new s_FormatInfo( "0.01",	"0.002",	"{0:0.000}","",		"{0:0.0000}"),
            new s_FormatInfo( "0.005",	"0.001",	"{0:0.000}","",		"{0:0.0000}"),
            new s_FormatInfo( "0.002",	"0.0005",	"{0:0.0000}","",	"{0:0.00000}"),
            new s_FormatInfo( "0.001",	"0.0002",	"{0:0.0000}","",	"{0:0.00000}"),
            new s_FormatInfo( "0.0005",	"0.0001",	"{0:0.0000}","",	"{0:0.00000}"),
            new s_FormatInfo( "0.0002",	"0.00005",	"{0:0.00000}","",	"{0:0.000000}"),
            new s_FormatInfo( "0.0001",	"0.00002",	"{0:0.000000}","",	"{0:0.000000}"),
            new s_FormatInfo( "0.00005","0.00001",	"{0:0.000000}","",	"{0:0.000000}"),
            new s_FormatInfo( "0.00002","0.000005",	"{0:0.0000000}","",	"{0:0.0000000}"),
            new s_FormatInfo( "0.00001","0.000002",	"{0:0.0000000}","",	"{0:0.0000000}")
        };


        //---------------------------------------------------------------------
        // Logarithmische Darstellung
        //---------------------------------------------------------------------
        internal static s_FormatInfo[] scaleLogStr = 
        {
            new s_FormatInfo( "10100000.0",	"2000000.0",		"{0:00e+0}",	"",		"{0:0.0}"),
            new s_FormatInfo( "5050000.0",	"1000000.0",		"{0:00e+0}",	"",		"{0:0.0}"),
            new s_FormatInfo( "2020000.0",	"500000.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "1010000.0",	"200000.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "505000.0",	"100000.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "202000.0",	"50000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "101000.0",	"20000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "50500.0",	"10000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "20200.0",	"5000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "10100.0",	"2000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "5050.0",	"1000.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "2020.0",	"500.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "1010.0",	"200.0",		"{0:0}",		"",		"{0:0.0}"),
            new s_FormatInfo( "505.0",	"100.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "202.0",	"50.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "101.0",	"20.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "50.5",  "10.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "20.21",	"5.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "10.1",	"2.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "5.05",	"1.0",		    "{0:0}",    	"",		"{0:0.0}"),
            new s_FormatInfo( "2.02",	"0.5",		"{0:0.0}",	"",		"{0:0.0}"),
            new s_FormatInfo( "1.01",	"0.2",		"{0:0.0}",	"",		"{0:0.00}"),
            new s_FormatInfo( "0.5",	"0.1",		"{0:0.00}",	"",		"{0:0.000}"),
            new s_FormatInfo( "0.2",	"0.05",		"{0:0.00}",	"",		"{0:0.000}"),
            new s_FormatInfo( "0.1",	"0.02",		"{0:0.00}",	"",		"{0:0.000}"),
            new s_FormatInfo( "0.05",	"0.01",		"{0:0.000}","",		"{0:0.0000}"),
            new s_FormatInfo( "0.02",	"0.005",	"{0:0.000}","",		"{0:0.0000}"),
            new s_FormatInfo( "0.01",	"0.002",	"{0:0.000}","",		"{0:0.0000}"),
            new s_FormatInfo( "0.005",	"0.001",	"{0:0.000}","",		"{0:0.0000}"),
            new s_FormatInfo( "0.002",	"0.0005",	"{0:0.0000}","",	"{0:0.00000}"),
            new s_FormatInfo( "0.001",	"0.0002",	"{0:0.0000}","",	"{0:0.00000}"),
            new s_FormatInfo( "0.0005",	"0.0001",	"{0:0.0000}","",	"{0:0.00000}"),
            new s_FormatInfo( "0.0002",	"0.00005",	"{0:0.00000}","",	"{0:0.000000}"),
            new s_FormatInfo( "0.0001",	"0.00002",	"{0:0.000000}","",	"{0:0.000000}"),
            new s_FormatInfo( "0.00005","0.00001",	"{0:0.000000}","",	"{0:0.000000}"),
            new s_FormatInfo( "0.00002","0.000005",	"{0:0.0000000}","",	"{0:0.0000000}"),
            new s_FormatInfo( "0.00001","0.000002",	"{0:0.0000000}","",	"{0:0.0000000}")
        };
        //---------------------------------------------------------------------
        // Winkel-Zeit
        //---------------------------------------------------------------------
        internal static s_FormatInfo[] scaleAngleStr = 
        {
   	        new s_FormatInfo( "2592000",	"216000",		"{0:0.HH}",	                "",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "1296000",	"108000",		"{0:0.HH}",	                "",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "648000",		"108000",		"{0:0.HH}",	                "",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "216000",		"54000",		"{0:0.HH0:0.mm}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "54000",		"10800",		"{0:0.HH0:0.mm}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "21600",		"3600",		    "{0:0.HH0:0.mm}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "7200",		"1200",		    "{0:0.HH0:0.mm}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "3600",		"600",		    "{0:0.HH0:0.mm}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "1440",		"240",		    "{0:0.HH0:0.mm}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "720",		"140",		    "{0:0.HH0:0.mm0:0.ss}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "360",		"60",		    "{0:0.HH0:0.mm0:0.ss}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "120",		"20",		    "{0:0.HH0:0.mm0:0.ss}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "30",		    "5",		    "{0:0.HH0:0.mm0:0.ss}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "10",		    "2",		    "{0:0.HH0:0.mm0:0.ss}",		"",		"{0:0.HH0:0.mm0:0.0ss}"),
            new s_FormatInfo( "5",		    "1",		    "{0:0.HH0:0.mm0:0.ss}",		"",		"{0:0.HH0:0.mm0:0.00ss}"),
            new s_FormatInfo( "2",		    "0.5",		    "{0:0.HH0:0.mm0:0.0ss}",		"",		"{0:0.HH0:0.mm0:0.00ss}"),
            new s_FormatInfo( "1",		    "0.2",		    "{0:0.HH0:0.mm0:0.0ss}",		"",		"{0:0.HH0:0.mm0:0.00ss}"),
            new s_FormatInfo( "0.5",		    "0.1",		    "{0:0.HH0:0.mm0:0.00ss}",	"",		"{0:0.HH0:0.mm0:0.00ss}"),
            new s_FormatInfo( "0.2",	    "0.05",		    "{0:0.HH0:0.mm0:0.00ss}",	"",		"{0:0.HH0:0.mm0:0.000ss}"),
            new s_FormatInfo( "0.1",	    "0.02",		    "{0:0.HH0:0.mm0:0.00ss}",	"",		"{0:0.HH0:0.mm0:0.000ss}"),
            new s_FormatInfo( "0.05",	    "0.01",		    "{0:0.HH0:0.mm0:0.000ss}",	"",		"{0:0.HH0:0.mm0:0.0000ss}"),
            new s_FormatInfo( "0.02",	    "0.005",        "{0:0.HH0:0.mm0:0.0000ss}",	"",		"{0:0.HH0:0.mm0:0.0000ss}")
        };
    }

    //=========================================================================
    //
    //! \class	CFormatList
    //
    //=========================================================================
    internal abstract class CFormatList
    {

        //---------------------------------------------------------------------
        // class variable
        //---------------------------------------------------------------------
        private bool m_bIsXMLList;

        /// <summary>
        /// Holds the entries; after Config succeeds it is sorted ascending by rangeValue, which the
        /// search in GetFormatString depends on.
        /// </summary>
        private List<CFormatObject> m_ObjectList;

        //---------------------------------------------------------------------
        // FUNCTION:    CFormatList()
        //
        // DESCRIPTION: constructor for the class CFormatList, init instances
        //
        //---------------------------------------------------------------------
        internal CFormatList()
        {
            // create the array list
            m_ObjectList = new List<CFormatObject>(10);
            // Only a successful Load sets the flag to true, and apart from SetIsXMLList nothing
            // sets it back, so it keeps its value across later calls to Config.
            m_bIsXMLList = false;

        }

        //---------------------------------------------------------------------
        // FUNCTION:    CFormatList()
        //
        // DESCRIPTION: constructor for the class CFormatList, init instances
        //
        //---------------------------------------------------------------------
        internal CFormatList(int size)
        {
            // create the array list
            m_ObjectList = new List<CFormatObject>(size);
            // Same setup as the default constructor; the size only sets the initial capacity, not
            // how many entries Config adds.
            m_bIsXMLList = false;

        }

        //---------------------------------------------------------------------
        // FUNCTION:    Dispose()
        //
        // DESCRIPTION: clear the List.
        //
        //---------------------------------------------------------------------
        internal void Dispose()
        {
            // Only empties the list; the singleton stays reachable through Exemplar and can be
            // refilled by calling Config again.
            m_ObjectList.Clear();
        }

        //---------------------------------------------------------------------
        // FUNCTION:    Config()
        //
        // DESCRIPTION: Load format list from xml or standard format
        //
        //---------------------------------------------------------------------
        internal bool Config()
        {

            // Starting from an empty list makes a repeated Config replace the entries instead of
            // appending to them.
            DeleteList();
            //---------------------------------------------------------------------
            // Einlesen aus XML-Datei
            //---------------------------------------------------------------------
            if( !Load() )
            {
                // standard einlesen
                DeleteList();

                //---------------------------------------------------------------------
                // Einlesen o. Neuladen Formatdatei
                //---------------------------------------------------------------------
                s_FormatInfo formatInfo = new s_FormatInfo();
                // Load can fail after already adding some entries, hence the second clear above.
                // The row count is GetStdFormatSize divided by formatInfo.GetSizeOf(). Each
                // subclass returns its table length times 20, so the loop covers exactly the table
                // rows when that size is 20. With the base GetStdFormatSize of 0, it covers no
                // rows.
                for(int i = 0; i < GetStdFormatSize() / formatInfo.GetSizeOf(); i++)
                {
                    // A fresh object per row, because each one is stored in the list by reference.
                    CFormatObject pObject = new CFormatObject();

                    // The bool result is not checked; when the index is accepted, formatInfo is
                    // overwritten with row i of the subclass's table.
                    GetStdFormat( ref formatInfo, i );
                    // A row whose range string is rejected stops Config with false, leaving the
                    // rows added so far in the list and unsorted. For the decimal, log and angle
                    // lists this never happens, since their parser turns unreadable text into 0
                    // and still returns true.
                    if( !FormatRangeValue( formatInfo.rangeValue, ref pObject.rangeValue ))
                    {
                        return false;
                    }
                    // Same rule for the grid step, e.g. "01:00:00" in the time table becomes 1/24
                    // ≈ 0.0417 days.
                    if( !FormatRangeValue( formatInfo.mainGrid, ref pObject.mainGrid ))
                    {
                        return false;
                    }
                    // The built-in decimal, log and angle tables have an empty legend string, so
                    // asking those lists for tsLegend yields an empty format.
                    pObject.formatString.Add( formatInfo.scaleTxt );
                    pObject.formatString.Add( formatInfo.legendTxt );
                    pObject.formatString.Add( formatInfo.tooltipTxt );
                    Add( pObject );
                }
            }
            // Both sources end here sorted ascending by rangeValue; the built-in tables run from
            // large to small ranges, so sorting reverses them, and an XML file may list its
            // entries in any order.
            SortList();

            // Also returns true when Load succeeded but matched no elements; the list is then
            // empty and GetFormatString reports false for every request.
            return true;
        }

        //---------------------------------------------------------------------
        // FUNCTION:    Add()
        //
        // DESCRIPTION: Add a CFormatObject to the list.
        //
        // PARAMETER:   pObject the new CFormatObject.
        //
        //---------------------------------------------------------------------
        internal void Add(CFormatObject pObject)
        {
            // Appends without checking order or duplicates; SortList must run before
            // GetFormatString is used, as Config does.
            m_ObjectList.Add(pObject);
        }

        /// <summary>
        /// Empties the list and leaves the XML flag as it is.
        /// </summary>
        internal void DeleteList()
        {
            m_ObjectList.Clear();
        }

        //---------------------------------------------------------------------
        // FUNCTION:    GetListCount()
        //
        // DESCRIPTION: Return size of list.
        //
        //---------------------------------------------------------------------
        internal int GetListCount()
        {
            return m_ObjectList.Count;
        }

        //---------------------------------------------------------------------
        // FUNCTION:    GetFormatString()
        //
        //---------------------------------------------------------------------
        internal bool GetFormatString(ref string scaleStr, ref double intervall, ref double mainGrid, eTypes typ, double rangeValue)
        {
            // Nothing to choose from before Config has filled the list or after Dispose; the ref
            // outputs are then left as the caller passed them.
            if( m_ObjectList.Count <= 0 )
            {
                return false;
            }
            // The list is sorted ascending, so entry 0 has the smallest range; any request below
            // it gets that entry. For example, a decimal request of 0.000001 gets the 0.00001 row
            // with grid 0.000002.
            if( rangeValue < m_ObjectList[ 0 ].rangeValue )
            {
                // typ becomes 0, 1 or 2, and every entry built by Config or Load has exactly three
                // strings, so this index is in range.
                scaleStr = m_ObjectList[ 0 ].formatString[(int)typ];
                intervall = m_ObjectList[ 0 ].rangeValue;
                mainGrid = m_ObjectList[ 0 ].mainGrid;
                return true;
            }
            // prevId trails the loop index by one. When entry i is the first whose range reaches
            // the request, entry i-1 is returned: the largest range below the request, or entry 0
            // when the request equals it.
            int prevId = 0;
            for( int i = 1; i < m_ObjectList.Count; i++ )
            {
                // Decimal example: a request of 12 passes 10.1 and stops at 20.21, returning the
                // 10.1 row with grid 2.0 and scale "{0:0}". A request equal to a row's range, such
                // as 10.1, stops at that row and returns the row below it, 5.05.
                if( m_ObjectList[ i ].rangeValue >= rangeValue )
                {
                    scaleStr = m_ObjectList[ prevId ].formatString[(int)typ];
                    intervall = m_ObjectList[ prevId ].rangeValue;
                    mainGrid = m_ObjectList[ prevId ].mainGrid;
                    return true;
                }
                prevId = i;
            }
            // Reached only when the request exceeds every range; prevId is then Count-1, so all
            // three outputs come from the largest entry, e.g. a decimal request of 20,000,000 gets
            // the 10100000.0 row.
            scaleStr = m_ObjectList[ m_ObjectList.Count-1 ].formatString[(int)typ];
            intervall = m_ObjectList[ prevId ].rangeValue;
            mainGrid = m_ObjectList[ prevId ].mainGrid;

            return true;
        }

        /// <summary>
        /// Exchange sort into ascending rangeValue: i always equals j and k always equals m, so
        /// each pass compares position i with every later position and swaps when the later one is
        /// smaller. O(n²) comparisons. Equal ranges can change their relative order: values 5, 5, 3
        /// end as 3, 5, 5 with the two fives reversed.
        /// </summary>
        internal void SortList()
        {
            int i = 0;
            int k;
            // For an empty list Count - 1 is -1 and for a single entry it is 0, so the loop does
            // not run in either case.
            for(int j = 0; j < m_ObjectList.Count - 1; j++ )
            {
                k = i + 1;
                for( int m = j + 1; m < m_ObjectList.Count; m++ )
                {
                    if( m_ObjectList[ k ].rangeValue < m_ObjectList[ i ].rangeValue  )
                    {
                        // After a swap position i holds the smaller value, and the remaining
                        // comparisons in this pass test against that new value.
                        Exchange( i, k );
                    }
                    k++;
                }
                i++;
            }
        }

        /// <summary>
        /// Both indexes must be valid positions, otherwise the List indexer throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        internal void Exchange( int objId1, int objId2 )
        {
            CFormatObject tmp = m_ObjectList[ objId1 ];
            m_ObjectList[ objId1 ] = m_ObjectList[ objId2 ];
            m_ObjectList[ objId2 ] = tmp;
        }

        /// <summary>
        /// True once a Load call has filled the list from the XML file.
        /// </summary>
        internal bool GetIsXMLList()
        {
            return m_bIsXMLList;
        }
        /// <summary>
        /// Settable from outside as well; the built-in fallback in Config does not call it.
        /// </summary>
        internal void SetIsXMLList( bool newValue )
        {
            m_bIsXMLList = newValue;
        }

        /// <summary>
        /// Indexes CFormatObject.formatString, so the values 0, 1 and 2 must keep matching the
        /// order in which Config and Load add the scale, legend and tooltip strings.
        /// </summary>
        internal enum eTypes
        {
            tsScale = 0,
            tsLegend,
            tsTooltip
        }

        /// <summary>
        /// Base default reports no row; each concrete list overrides it to copy row i from its own
        /// static table in CFormatObject.
        /// </summary>
        internal virtual bool GetStdFormat(ref s_FormatInfo formatInfo, int i)
        {
            return false;
        }
        /// <summary>
        /// Base default of 0 gives Config's fallback loop no rows in a subclass that does not
        /// override it.
        /// </summary>
        internal virtual int GetStdFormatSize()
        {
            return 0;
        }
        /// <summary>
        /// Base default rejects every string, so a subclass without an override makes Load and
        /// Config's fallback return false at their first entry.
        /// </summary>
        internal virtual Boolean FormatRangeValue(String strValue, ref double value)
        {
            return false;
        }
        /// <summary>
        /// Load skips every child of Scales whose name this rejects, including non-element children
        /// such as comments, whose Name is "#comment".
        /// </summary>
        internal abstract Boolean CheckNodeTag(String tagString);

        //---------------------------------------------------------------------
        // FUNCTION:    Load()
        //
        // DESCRIPTION: read an xml-format
        //
        //---------------------------------------------------------------------
        bool Load()
        {
            // Failures inside, such as a malformed file, a missing Formats/Scales node or a
            // missing child element (a null node whose InnerXml throws), end in the catch and
            // return false, and Config then uses the built-in table.
            try
            {
                XmlDocument pDoc = new XmlDocument();
                // A null resolver keeps XmlDocument from fetching external resources, such as a
                // DTD the file refers to.
                pDoc.XmlResolver = null;
                String fileName = String.Empty;

                fileName = String.Format( "{0}{1}", CFormatObject.FILE_NAME, CFormatObject.FILE_EXT );
                // A missing file is the ordinary fallback case and returns false without throwing.
                if( !File.Exists(fileName) )
                {
                    return false;
                }
                pDoc.Load(fileName);

                // The path is evaluated from the document, so the root element must be Formats
                // with Scales directly under it.
                XmlNode pNode = pDoc.SelectSingleNode("Formats/Scales");
                XmlNodeList pChilds = pNode.ChildNodes;
                // Entries for all five lists can share one file; each list keeps only the children
                // its CheckNodeTag accepts.
                for( int i = 0; i < pChilds.Count; i++ )
                {
                    XmlNode pChild = pChilds.Item( i );

                    if( CheckNodeTag(pChild.Name) )
                    {
                        CFormatObject pObject = new CFormatObject();

                        // RangeValue and MainGrid go through the same FormatRangeValue as the
                        // built-in strings, so the file must use that notation, e.g. "00:15:00" or
                        // "2d06:00:00" for the time lists and plain decimals like "0.5" for the
                        // others.
                        XmlNode pRoot = pChild.SelectSingleNode("RangeValue");
                        if( !FormatRangeValue( pRoot.InnerXml, ref pObject.rangeValue ))
                        {
                            // A rejected value aborts the whole load; objects already added stay
                            // in the list until Config clears it.
                            return false;
                        }
                        pRoot = pChild.SelectSingleNode("MainGrid");
                        if( !FormatRangeValue( pRoot.InnerXml, ref pObject.mainGrid ))
                        {
                            return false;
                        }
                        pRoot = pChild.SelectSingleNode("ScaleFormat");
                        // InnerXml returns the element content as markup, so escaped characters
                        // such as &amp; stay escaped in the stored format string.
                        pObject.formatString.Add( pRoot.InnerXml );

                        pRoot = pChild.SelectSingleNode("LegendFormat");
                        pObject.formatString.Add( pRoot.InnerXml );

                        pRoot = pChild.SelectSingleNode("TooltipFormat");
                        pObject.formatString.Add( pRoot.InnerXml );

                        Add(pObject);
                    }
                }
            }
            catch( Exception )
            {
                return false;
            }
            // Reached even when no child matched, in which case the list is empty and the flag is
            // still set.
            SetIsXMLList( true );

            return true;
        }

    }

    //---------------------------------------------------------------------
    // Absolute-Zeit, Tage + hh:mm:ss
    //---------------------------------------------------------------------
    internal class CTimeFormatList : CFormatList
    {
        //---------------------------------------------------------------------
        // class variable
        //---------------------------------------------------------------------
        private static CTimeFormatList pInstanz = null;

        /// <summary>
        /// Copies row i of scaleTimeStr; an index at or beyond the computed row count returns false
        /// and leaves formatInfo unchanged.
        /// </summary>
        internal override bool GetStdFormat(ref s_FormatInfo formatInfo, int i)
        {
            if( i < GetStdFormatSize() / formatInfo.GetSizeOf() )
            {
                formatInfo = CFormatObject.scaleTimeStr[i];
                return true;
            }
            return false;
        }
        internal override int GetStdFormatSize()
        {
            // Twenty times the 23 rows of scaleTimeStr, i.e. 460; Config and GetStdFormat divide
            // this by GetSizeOf to get a row count.
            return CFormatObject.scaleTimeStr.Length * 2 /*i.e. rangeVal*2 */ * 10;
        }
        /// <summary>
        /// Turns a range string into a number of days. A string with a colon may start with a
        /// whole-day prefix ending in "d", then has a time of day, then optionally a dot and a
        /// millisecond part. A string without a colon must be a positive whole number of days. For
        /// example, "06:00:00" gives 0.25, "00:00:00.500" gives 0.5/86400 ≈ 0.0000058, and "365"
        /// gives 365.
        /// </summary>
        internal override Boolean FormatRangeValue(String strValue, ref double value)
        {
            DateTime timeObj = new DateTime();
            long days = 0;
            int daytime = 0;
            int ms = 0;
            int v = strValue.IndexOf( ":",0 );
            if( v >= 0 )
            {
                // The day prefix is taken only when "d" follows at least one character, so
                // "2d06:00:00" becomes 2 days plus "06:00:00".
                v = strValue.IndexOf("d", 0);
                if( v > 0 )
                {
                    string tmp = strValue.Substring( 0, v );
                    strValue = strValue.Substring( v + 1, strValue.Length - (v + 1) );
                    days = Convert.ToInt32( tmp );
                }
                // The digits after the dot are read as a whole number of milliseconds, so ".500"
                // gives 500 ms and ".5" gives 5 ms; the dot and digits are cut off before the time
                // is parsed.
                v = strValue.IndexOf( ".",0 );
                if( v >= 0 )
                {
                    string tmp = strValue.Substring( v + 1, strValue.Length - (v +1) );
                    strValue = strValue.Substring( 0, v );
                    ms = Convert.ToInt32( tmp );
                }
                // DateTime.Parse follows the current culture; only hour, minute and second are
                // used, and the date part is ignored. Unreadable text throws FormatException: Load
                // catches it, but from Config's fallback path it propagates to Config's caller.
                DateTime time = DateTime.Parse( strValue );
                timeObj = DateTime.Parse( strValue );
                daytime = timeObj.Hour * 3600 + timeObj.Minute * 60 + timeObj.Second;
            }
            else
            {
                // Without a colon the string is a whole day count; zero or a negative number
                // returns false, and non-numeric text throws from Convert.ToInt64.
                days = Convert.ToInt64(strValue);
                if(days <= 0)
                {
                    return false;
                }
            }
            // Total seconds divided by 86,400, e.g. "1d00:30:00" gives (86400 + 1800)/86400 ≈
            // 1.0208 days; dividing ms by 1000.0 keeps the sub-second part fractional.
            value =(((days* 24*3600) + daytime + ms/1000.0)/(24*3600));
            return true;
        }

        /// <summary>
        /// Compares against the tag set in the constructor; CITimeFormatList overrides this with
        /// its own tag even though its constructor chain also sets this field.
        /// </summary>
        internal override Boolean CheckNodeTag(String tagString)
        {
            return tagString == m_NodeTagStr;
        }
        //---------------------------------------------------------------------
        // FUNCTION:    CTimeFormatList()
        //
        // DESCRIPTION: constructor for the class CTimeFormatList, init instances
        //
        //---------------------------------------------------------------------
        internal CTimeFormatList()
        {
            // Runs after the field initializer has set the empty string, so every instance,
            // including CITimeFormatList ones, ends up with "AbsolutTimeFormat".
            m_NodeTagStr = "AbsolutTimeFormat";
        }

        //---------------------------------------------------------------------
        // FUNCTION:    Exemplar()
        //
        // DESCRIPTION: singelton pattern
        //
        //---------------------------------------------------------------------
        static public CTimeFormatList Exemplar()
        {
            // Created on the first call and returned from then on; the list stays empty until the
            // caller runs Config on it.
            if( pInstanz == null )
            {
                pInstanz = new CTimeFormatList();
            }
            return pInstanz;
        }

        /// <summary>
        /// Read only by this class's CheckNodeTag.
        /// </summary>
        private String m_NodeTagStr = String.Empty;
    }

    //---------------------------------------------------------------------
    // Intervall-Zeit
    //---------------------------------------------------------------------
    internal class CITimeFormatList : CTimeFormatList
    {

        //---------------------------------------------------------------------
        // class variable
        //---------------------------------------------------------------------
        private static CITimeFormatList pInstanz = null;

        /// <summary>
        /// Reads scaleITimeStr instead of scaleTimeStr, while range strings are still parsed by the
        /// inherited CTimeFormatList.FormatRangeValue, so both notations and results in days carry
        /// over.
        /// </summary>
        internal override bool GetStdFormat(ref s_FormatInfo formatInfo, int i)
        {
            if( i < GetStdFormatSize() / formatInfo.GetSizeOf() )
            {
                formatInfo = CFormatObject.scaleITimeStr[i];
                return true;
            }
            return false;
        }
        internal override int GetStdFormatSize()
        {
            // Twenty times the 20 rows of scaleITimeStr, i.e. 400.
            return CFormatObject.scaleITimeStr.Length * 2 /*i.e. rangeVal*2 */ * 10;
        }
        /// <summary>
        /// Accepts only IntervallTimeFormat elements, so this list does not pick up the
        /// AbsolutTimeFormat entries matched by the base tag.
        /// </summary>
        override internal Boolean CheckNodeTag(String tagString)
        {
            return tagString == "IntervallTimeFormat";
        }
        //---------------------------------------------------------------------
        // FUNCTION:    CITimeFormatList()
        //
        // DESCRIPTION: constructor for the class CITimeFormatList, init instances
        //
        //---------------------------------------------------------------------
        internal CITimeFormatList()
        {
        }

        //---------------------------------------------------------------------
        // FUNCTION:    Exemplar()
        //
        // DESCRIPTION: singelton pattern
        //
        //---------------------------------------------------------------------
        static public new CITimeFormatList Exemplar()
        {
            // Declared new to hide CTimeFormatList.Exemplar and backed by its own static field, so
            // the interval and absolute-time singletons are separate objects with separate lists;
            // calling Exemplar through the CTimeFormatList name still returns the absolute-time
            // instance.
            if( pInstanz == null )
            {
                pInstanz = new CITimeFormatList();
            }
            return pInstanz;
        }
    }

    //---------------------------------------------------------------------
    // Dezimal-Zeit
    //---------------------------------------------------------------------
    internal class CDecimalFormatList : CFormatList
    {

        //---------------------------------------------------------------------
        // class variable
        //---------------------------------------------------------------------
        private static CDecimalFormatList pInstanz = null;

        /// <summary>
        /// Copies row i of scaleDecimalStr; an out-of-range index returns false and leaves
        /// formatInfo unchanged.
        /// </summary>
        internal override bool GetStdFormat(ref s_FormatInfo formatInfo, int i)
        {
            if( i < GetStdFormatSize() / formatInfo.GetSizeOf() )
            {
                formatInfo = CFormatObject.scaleDecimalStr[i];
                return true;
            }
            return false;
        }
        internal override int GetStdFormatSize()
        {
            // Twenty times the 37 rows of scaleDecimalStr, i.e. 740.
            return CFormatObject.scaleDecimalStr.Length * 2 /*i.e. rangeVal*2 */ * 10;
        }
        /// <summary>
        /// Uses en-US rules so the dot is the decimal separator whatever the user's culture.
        /// AllowDecimalPoint alone rejects signs, exponents, thousands separators and surrounding
        /// spaces, so "-1", "1e5" or " 2" become 0. The method never returns false; such an entry
        /// is kept with range 0 and sorts to the front of the list.
        /// </summary>
        internal override Boolean FormatRangeValue(String strValue, ref double value)
        {
            double val;
            System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo("en-US");
            if( !double.TryParse(strValue, System.Globalization.NumberStyles.AllowDecimalPoint, ci, out val) )
            {
                value = 0;
            }
            else
            {
                value = val;
            }
            return true;
        }

        /// <summary>
        /// Accepts only DecimalFormat elements from the shared XML file.
        /// </summary>
        internal override Boolean CheckNodeTag(String tagString)
        {
            return tagString == "DecimalFormat";
        }
        //---------------------------------------------------------------------
        // FUNCTION:    CDecimalFormatList()
        //
        // DESCRIPTION: constructor for the class CDecimalFormatList, init instances
        //
        //---------------------------------------------------------------------
        internal CDecimalFormatList()
        {
        }

        //---------------------------------------------------------------------
        // FUNCTION:    Exemplar()
        //
        // DESCRIPTION: singelton pattern
        //
        //---------------------------------------------------------------------
        static public CDecimalFormatList Exemplar()
        {
            // Created on the first call and returned from then on; Config must still run before
            // GetFormatString returns anything.
            if( pInstanz == null )
            {
                pInstanz = new CDecimalFormatList();
            }
            return pInstanz;
        }
    }

    //---------------------------------------------------------------------
    // Angle-Zeit
    //---------------------------------------------------------------------
    internal class CAngleFormatList : CFormatList
    {

        //---------------------------------------------------------------------
        // class variable
        //---------------------------------------------------------------------
        private static CAngleFormatList pInstanz = null;

        /// <summary>
        /// Copies row i of scaleAngleStr; an out-of-range index returns false and leaves formatInfo
        /// unchanged.
        /// </summary>
        internal override bool GetStdFormat(ref s_FormatInfo formatInfo, int i)
        {
            if( i < GetStdFormatSize() / formatInfo.GetSizeOf() )
            {
                formatInfo = CFormatObject.scaleAngleStr[i];
                return true;
            }
            return false;
        }
        internal override int GetStdFormatSize()
        {
            // Twenty times the 22 rows of scaleAngleStr, i.e. 440.
            return CFormatObject.scaleAngleStr.Length * 2 /*i.e. rangeVal*2 */ * 10;
        }
        /// <summary>
        /// Same en-US parsing as the decimal list: plain numbers like "2592000" or "0.5" parse,
        /// anything with a sign or exponent becomes 0, and the result is always true.
        /// </summary>
        internal override Boolean FormatRangeValue(String strValue, ref double value)
        {
            double val;
            System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo("en-US");
            if( !double.TryParse(strValue, System.Globalization.NumberStyles.AllowDecimalPoint, ci, out val) )
            {
                value = 0;
            }
            else
            {
                value = val;
            }
            return true;
        }

        /// <summary>
        /// Accepts only AngleFormat elements.
        /// </summary>
        internal override Boolean CheckNodeTag(String tagString)
        {
            return tagString == "AngleFormat";
        }
        //---------------------------------------------------------------------
        // FUNCTION:    CAngleFormatList()
        //
        // DESCRIPTION: constructor for the class CAngleFormatList, init instances
        //
        //---------------------------------------------------------------------
        internal CAngleFormatList()
        {
        }

        //---------------------------------------------------------------------
        // FUNCTION:    Exemplar()
        //
        // DESCRIPTION: singelton pattern
        //
        //---------------------------------------------------------------------
        static public CAngleFormatList Exemplar()
        {
            // A separate singleton from the other lists, created on the first call; Config must
            // still run before it holds entries.
            if( pInstanz == null )
            {
                pInstanz = new CAngleFormatList();
            }
            return pInstanz;
        }
    }

    //---------------------------------------------------------------------
    // LOg-Zeit
    //---------------------------------------------------------------------
    internal class CLogFormatList : CFormatList
    {

        //---------------------------------------------------------------------
        // class variable
        //---------------------------------------------------------------------
        private static CLogFormatList pInstanz = null;

        /// <summary>
        /// Copies row i of scaleLogStr, whose rows match scaleDecimalStr entry for entry.
        /// </summary>
        internal override bool GetStdFormat(ref s_FormatInfo formatInfo, int i)
        {
            if( i < GetStdFormatSize() / formatInfo.GetSizeOf() )
            {
                formatInfo = CFormatObject.scaleLogStr[i];
                return true;
            }
            return false;
        }
        internal override int GetStdFormatSize()
        {
            // Twenty times the 37 rows of scaleLogStr, i.e. 740, the same as the decimal list.
            return CFormatObject.scaleLogStr.Length * 2 /*i.e. rangeVal*2 */ * 10;
        }
        /// <summary>
        /// Same rules as the decimal list: en-US dot separator, no signs or exponents, unreadable
        /// text becomes 0, and the result is always true.
        /// </summary>
        internal override Boolean FormatRangeValue(String strValue, ref double value)
        {
            double val;
            System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo("en-US");
            if( !double.TryParse(strValue, System.Globalization.NumberStyles.AllowDecimalPoint, ci, out val) )
            {
                value = 0;
            }
            else
            {
                value = val;
            }
            return true;
        }

        /// <summary>
        /// Accepts only LogFormat elements.
        /// </summary>
        internal override Boolean CheckNodeTag(String tagString)
        {
            return tagString == "LogFormat";
        }
        //---------------------------------------------------------------------
        // FUNCTION:    CLogFormatList()
        //
        // DESCRIPTION: constructor for the class CLogFormatList, init instances
        //
        //---------------------------------------------------------------------
        internal CLogFormatList()
        {
        }

        //---------------------------------------------------------------------
        // FUNCTION:    Exemplar()
        //
        // DESCRIPTION: singelton pattern
        //
        //---------------------------------------------------------------------
        static public CLogFormatList Exemplar()
        {
            // A separate singleton from the other lists, created on the first call; Config must
            // still run before it holds entries.
            if( pInstanz == null )
            {
                pInstanz = new CLogFormatList();
            }
            return pInstanz;
        }
    }
}

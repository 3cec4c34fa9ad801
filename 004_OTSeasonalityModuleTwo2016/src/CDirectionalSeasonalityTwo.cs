/*
 * Defines a seasonality indicator with four parameters (periodicity, lookback years, a
 * market-relative flag and a reference symbol) and one plotted line. Plot and GetEntryFilterData
 * both go through PlotIndicator. PlotIndicator checks the data and asks
 * MelveNo.CSeasonalityModule.indMonthlySeasonality2 for a per-bar series over the whole loaded
 * date range. It then scales that series by 100 and either draws it or, when the call fails or
 * every value is zero, shows a text message in the plot area. The text graph is kept in a field
 * across calls, and each public override logs exceptions that its filter accepts instead of
 * letting them escape.
 */
using System;

namespace OTSeasonalityModuleTwo2016
{
    public sealed class CDirectionalSeasonalityTwo : DrasaDex.CIndicatorBase
    {
        /// <summary>
        /// Holds the no-data message graph. It is created on the first empty result and then
        /// reused, so repeated plots update one graph instead of adding new ones.
        /// </summary>
        private CGraphText moTextGraph;
        private string msNoDataText;
        // The language hands the parameters in this order, the reference symbol as the string of the last (026 PluginDataSeasonalityTwo).
        public CDirectionalSeasonalityTwo()
        {
            Name = "Seasonality Direction 2"; ShortName = "SEAD2";
            // Parameters are read back by their add order: mafParamValue[0] is periodicity, [1] is
            // lookback years, [2] is the market-relative flag, and masParamValueString[3] is the
            // reference symbol.
            AddParameter("Seasonality", DrasaDex.enuParamType.enuParamTypeEnum, (float)DrasaDex.enuSeasonalityPeriodicity.enuSeasonalityMonthly);
            AddParameter("Lookback Years", DrasaDex.enuParamType.enuParamTypeInteger, 10);
            AddParameter("Market Relative", DrasaDex.enuParamType.enuParamTypeBoolean, 0);
            AddParameter("Reference Symbol", DrasaDex.enuParamType.enuParamTypeString, 0);
            // This line is index 0, so manLineColor[0], manLineStyle[0] and manLineWidth[0] style
            // both the plotted series and the no-data text.
            AddLine("Seasonality", 0x0000FF, DrasaDex.enuLineStyle.enuLineStyleSolid, 1);
        }
        /// <summary>
        /// Used inside exception filters: it stores the exception in the VB error state and returns
        /// true, so the filter goes on to FilterNativeException and Err() in the catch block can
        /// report it.
        /// </summary>
        private static bool SetProjectError(Exception e)
        {
            Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(e);
            return true;
        }
        public override bool ValidParameters(ref string sErrorDescription)
        {
            bool ValidParametersRet = default;
            string neStackTrace = "";
            try 
            {
                // A reference symbol is only required when market-relative is on, and text that is
                // only whitespace counts as empty.
                if (mafParamValue[2] != 0f && masParamValueString[3].Trim().Length == 0) {
                    sErrorDescription = "Please enter a valid reference symbol from the focus list.";
                    ValidParametersRet = false;
                    return ValidParametersRet;
                }
                ValidParametersRet = true;
            }
            catch (Exception e) when (SetProjectError(e) && DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), ref neStackTrace)){
                // Reached only if the filter accepts the exception; ValidParametersRet is still
                // false then, so the parameters are reported invalid.
                DrasaDex.modOTError.LogError(e, Microsoft.VisualBasic.Information.Err().Number, Microsoft.VisualBasic.Information.Err().Description, e.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + neStackTrace, false);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            return ValidParametersRet;
        }
        public override bool GetEntryFilterData(DrasaDex.CNSDPBase oDP, DrasaDex.CIndicatorLibBase oIndicators, ref float[] afLongIndicator, ref float[] afShortIndicator, ref bool bSeperateArrays)
        {
            bool GetEntryFilterDataRet = default;
            string neStackTrace = "";
            try 
            {
                // Long and short share one array, so the caller is told the arrays are not
                // separate.
                bSeperateArrays = false;
                // No plot object is passed here, so on an empty result PlotIndicator returns false
                // without creating the text graph.
                if (!PlotIndicator(oDP, ref afLongIndicator, oIndicators, null, false)) {
                    GetEntryFilterDataRet = false;
                    return GetEntryFilterDataRet;
                }
                // Assigns the same array reference, so both outputs see the same values.
                afShortIndicator = afLongIndicator;
                
                GetEntryFilterDataRet = true;
            }
            catch (Exception e) when (SetProjectError(e) && DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), ref neStackTrace)){
                DrasaDex.modOTError.LogError(e, Microsoft.VisualBasic.Information.Err().Number, Microsoft.VisualBasic.Information.Err().Description, e.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + neStackTrace, false);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            return GetEntryFilterDataRet;
        }
        public override void Plot(DrasaDex.CNSDPBase oDP, DrasaDex.CIndicatorLibBase oIndicators, DrasaDex.CSystemPlotExBase oPlot, DrasaDex.CVoteLineBase oSignals)
        {
            string neStackTrace = "";
            float[] afUnused = null;
            try 
            {
                // The result is ignored because drawing, or showing the no-data text, happens
                // inside PlotIndicator.
                PlotIndicator(oDP, ref afUnused, oIndicators, oPlot, true);
                
            }
            catch (Exception e) when (SetProjectError(e) && DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), ref neStackTrace)){
                DrasaDex.modOTError.LogError(e, Microsoft.VisualBasic.Information.Err().Number, Microsoft.VisualBasic.Information.Err().Description, e.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + neStackTrace, false);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
        }
        private bool PlotIndicator(DrasaDex.CNSDPBase oDP, ref float[] afSeasonality, DrasaDex.CIndicatorLibBase oIndicators, DrasaDex.CSystemPlotBase oPlot, bool bPlot)
        {
            bool PlotIndicatorRet = default;
            OTIndi2016.CIndicatorLib oIndiLoc;
            MelveNo.CSeasonalityModule oSeasonality = (MelveNo.CSeasonalityModule)(object)OTUtility2016.modUtilityMain.goGlobals.goSeasonalityModule;
            oIndiLoc = new OTIndi2016.CIndicatorLib();
            // Cast to the extended plot type to reach PlotArea, GraphManager and AddGraph; it is
            // null when called from GetEntryFilterData.
            DrasaDex.CSystemPlotExBase oPlotLoc = (DrasaDex.CSystemPlotExBase)(object)oPlot;
            
            // These early exits (non-time-based period, no records, missing reference symbol)
            // return false before the text graph is touched, so no message is shown for them.
            if (!oDP.Period.TimeBased) {
                return false;
            }
            
            if (oDP.NumRec <= 0) {
                return false;
            }
            
            if (mafParamValue[2] != 0f && masParamValueString[3].Trim().Length == 0) {
                return false;
            }
            
            // Covers the first to the last loaded bar; the float parameters are rounded to the
            // periodicity enum and to a whole year count, for example 9.6 becomes 10 years.
            PlotIndicatorRet = MelveNo.CSeasonalityModule.indMonthlySeasonality2(oDP, MelveNo.CSeasonalityModule.enuSeasonalityStats.enuObservations, oDP.get_Date(0), oDP.get_Date(oDP.NumRec - 1), 
            mafParamValue[2] != 0f, masParamValueString[3], (DrasaDex.enuSeasonalityPeriodicity)System.Math.Round((double)mafParamValue[0]), (int)System.Math.Round((double)mafParamValue[1]), ref afSeasonality);
            
            // Each value is scaled by 100, and the result turns true once any bar is non-zero and
            // stays true: 0, 0, 0.25 becomes 0, 0, 25 and returns true, while all zeros return
            // false.
            if (PlotIndicatorRet) {
                PlotIndicatorRet = false;
                for (int i = 0; i < oDP.NumRec; i++) {
                    if (!PlotIndicatorRet && afSeasonality[i] == 0f) {
                        PlotIndicatorRet = false;
                    } else {
                        PlotIndicatorRet = true;
                    }
                    afSeasonality[i] = afSeasonality[i] * 100f;
                }
            }
            if (PlotIndicatorRet == false) {
                if ((object)oPlotLoc == null) {
                    return false;
                }
                // A text graph that reports itself uninitialized is dropped, so a new one is
                // created and added below.
                if ((object)moTextGraph != null && moTextGraph.Initialized == false){
                    moTextGraph = null;
                }
                string sNoData = CSeasonalSummary.FormatNoDataText((DrasaDex.enuSeasonalityPeriodicity)System.Math.Round((double)mafParamValue[0]), msNoDataText, (int)System.Math.Round((double)mafParamValue[1]));
                if ((object)moTextGraph == null) {
                    // A value of -1 means no area has been assigned yet, so one is requested under
                    // ShortName as an indicator area.
                    if (oPlotLoc.PlotArea == -1) {
                        oPlotLoc.PlotArea = oPlotLoc.GraphManager.OTPicture.GetPlotArea(this.ShortName, DrasaDex.enuPlotType.enuPlotTypeIndicator);
                    }
                    moTextGraph = new CGraphText(oPlotLoc.PlotArea, manLineColor[0], sNoData);
                    oPlotLoc.AddGraph(moTextGraph, oPlotLoc.PlotArea);
                } else {
                    moTextGraph.SetData(sNoData);
                }
                return false;
            }
            if (bPlot) {
                // The same array fills every data argument of both calls.
                oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afSeasonality, manLineColor[0], manLineStyle[0], manLineWidth[0], afSeasonality, afSeasonality);
                oPlot.PlotFullScaleAuto(afSeasonality, afSeasonality);
            }
            return PlotIndicatorRet;
        }
    }
}

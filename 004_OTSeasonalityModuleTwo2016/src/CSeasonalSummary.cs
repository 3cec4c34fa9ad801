namespace OTSeasonalityModuleTwo2016
{
    /// <summary>The seasonality plug-ins' summary texts.</summary>
    public sealed class CSeasonalSummary
    {
        /// <summary>
        /// The note shown where a seasonal study finds no observations: sNoDataText (or a plain one) with the
        /// seasonal period and the look-back, e.g. "No seasonal data (Monthly, 10 years)".
        /// </summary>
        public static string FormatNoDataText(DrasaDex.enuSeasonalityPeriodicity nPeriodicity, string sNoDataText, int nLookback)
        {
            return (string.IsNullOrEmpty(sNoDataText) ? "No seasonal data" : sNoDataText) + " (" + nPeriodicity.ToString().Replace("enuSeasonality", "") + ", " + nLookback + " years)";
        }
    }
}

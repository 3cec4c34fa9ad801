using DrasaDex;

namespace OTSeasonalityModuleTwo2016
{
    /// <summary>
    /// A line of text a plottable adds to its pane (the seasonality indicator's "no data" note): drawn at
    /// the pane's top left in the plot's colour; the user can't select, move or edit it.
    /// </summary>
    public sealed class CGraphText : CGraphBase
    {
        private readonly int mnColor;
        private string msText;
        private IOTPicture moPicture;
        private object moTag;

        public CGraphText(int nPlotArea, int nColor, string sText)
        {
            mlScale = nPlotArea;
            mnColor = nColor;
            msText = sText;
        }

        /// <summary>True once the chart has given the note its picture.</summary>
        public bool Initialized { get { return moPicture != null; } }

        public void SetData(string sText)
        {
            msText = sText;
        }

        public override string Name { get { return "Text"; } }
        public override bool Selected { get { return false; } set { } }
        public override bool IsEmpty { get { return string.IsNullOrEmpty(msText); } }

        public override void Initialize(IOTPicture oPicture, IOTGraphManager oGraphManager, COTDPBase oDP)
        {
            moPicture = oPicture;
            moDP = oDP;
        }

        public override void Draw(float fOri_X, float fOri_Y, float fWidth, float fHeight, int nStartRec, int nEndRec)
        {
            if (moPicture == null || IsEmpty) return;
            moPicture.DrawScale = 0;
            moPicture.Text(msText, fOri_X + 4, fOri_Y + moPicture.TextHeight(msText) + 2, 0, 0, mnColor);
        }

        public override bool MouseDown(enuMouseButtons nButton, enuKeyMasks nShift, float fX, float fY, float fOri_X, float fOri_Y, float fWidth, float fHeight) { return false; }
        public override bool MouseUp(enuMouseButtons nButton, enuKeyMasks nShift, float fX, float fY, float fOri_X, float fOri_Y, float fWidth, float fHeight) { return false; }
        public override object GetProperties(short nPropId) { return null; }
        public override void SetProperties(short nPropId, object Value) { }
        public override byte[] GetSettings() { return System.Text.Encoding.UTF8.GetBytes(msText ?? ""); }
        public override void SetSettings(byte[] abySettings) { msText = System.Text.Encoding.UTF8.GetString(abySettings); }
        public override object GetTag() { return moTag; }
        public override void SetTag(object Value) { moTag = Value; }
    }
}

// Stands in for: the trading platform's application object (coclass STIApp). Only SetModeXML is
// called; it chooses, platform-wide, whether events go out as XML or as records.
using System;

namespace BraveNex
{
    public class STIAppClass : STIObject, STIApp
    {
        public STIAppClass() : base() { }

        public void SetModeXML(bool bXML)
        {
            CheckAlive();
            STIPlatform.XmlMode = bXML;
        }

        public void SwitchLinkGroupSymbol(int nLinkGroup, string bstrSym, string bstrExch) { throw new NotImplementedException(); }
        public string GetTraderName() { throw new NotImplementedException(); }
        public int GetDestinationList(ref Array arrayDests) { throw new NotImplementedException(); }
        public bool IsApiEnabled() { throw new NotImplementedException(); }
        public string GetServerTime() { throw new NotImplementedException(); }
        public int SendMessageBox(string bstrTrader, string bstrText) { throw new NotImplementedException(); }
        public int GetTraderList(string bstrAccount, ref Array arrayTraders) { throw new NotImplementedException(); }
        public void SwitchLinkGroupSymbolEx(ref structStiLinkGroup pStruct) { throw new NotImplementedException(); }
    }
}

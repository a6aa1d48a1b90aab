// Stand-in for the fldigi XML-RPC client libraries (IXDENIA_LIB.FLDIGI.FLDIGI and
// TGG_LIB.FLDIGI.FLDIGI), which NuGet does not serve: a small XML-RPC client over HTTP that
// calls fldigi's methods at XmlRpcServerName (fldigi listens on 127.0.0.1:7362 by default).
// Only the methods the logger calls are here.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Text;
using System.Xml.Linq;

namespace IXDENIA_LIB.FLDIGI
{
    public class FLDIGI
    {
        public string XmlRpcServerName { get; set; } = "http://localhost:7362";
        public int Timeout { get; set; } = 5000;

        /// <summary>Posts one methodCall and returns the response's value converted to T; a fault throws.</summary>
        protected T Call<T>(string method, params object[] args)
        {
            var body = new StringBuilder("<?xml version=\"1.0\"?><methodCall><methodName>").Append(method).Append("</methodName><params>");
            foreach (var a in args) body.Append("<param><value>").Append(Encode(a)).Append("</value></param>");
            body.Append("</params></methodCall>");
            var request = (HttpWebRequest)WebRequest.Create(XmlRpcServerName.TrimEnd('/') + "/RPC2");
            request.Method = "POST";
            request.ContentType = "text/xml";
            request.Timeout = Timeout;
            var bytes = Encoding.UTF8.GetBytes(body.ToString());
            using (var s = request.GetRequestStream()) s.Write(bytes, 0, bytes.Length);
            XDocument doc;
            using (var response = request.GetResponse())
            using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
                doc = XDocument.Parse(reader.ReadToEnd());
            var fault = doc.Root.Element("fault");
            if (fault != null)
                throw new InvalidOperationException(method + ": " + fault.Descendants("member")
                    .Where(m => (string)m.Element("name") == "faultString").Select(m => Decode(m.Element("value"))).FirstOrDefault());
            var value = Decode(doc.Root.Element("params")?.Element("param")?.Element("value"));
            if (typeof(T) == typeof(string) && value is byte[]) value = Encoding.UTF8.GetString((byte[])value);
            if (value == null) return default(T);
            return typeof(T) == typeof(object) ? (T)value : (T)Convert.ChangeType(value, typeof(T), CultureInfo.InvariantCulture);
        }

        protected void Call(string method, params object[] args) { Call<object>(method, args); }

        static string Encode(object a)
        {
            if (a is bool) return "<boolean>" + ((bool)a ? 1 : 0) + "</boolean>";
            if (a is int) return "<i4>" + a + "</i4>";
            if (a is double) return "<double>" + ((double)a).ToString("R", CultureInfo.InvariantCulture) + "</double>";
            if (a is byte[]) return "<base64>" + Convert.ToBase64String((byte[])a) + "</base64>";
            return "<string>" + SecurityElement.Escape(Convert.ToString(a, CultureInfo.InvariantCulture)) + "</string>";
        }

        static object Decode(XElement value)
        {
            if (value == null) return null;
            var typed = value.Elements().FirstOrDefault();
            if (typed == null) return value.Value;
            switch (typed.Name.LocalName)
            {
                case "i4": case "int": return int.Parse(typed.Value, CultureInfo.InvariantCulture);
                case "boolean": return typed.Value.Trim() == "1";
                case "double": return double.Parse(typed.Value, CultureInfo.InvariantCulture);
                case "base64": return Convert.FromBase64String(typed.Value);
                case "nil": return null;
                default: return typed.Value;
            }
        }

        public string Fldigi_Name() { return Call<string>("fldigi.name"); }
        public string Fldigi_Version() { return Call<string>("fldigi.version"); }
        public string Fldigi_Name_Version() { return Call<string>("fldigi.name_version"); }
        public string Fldigi_Config_Dir() { return Call<string>("fldigi.config_dir"); }
        public void Fldigi_Terminate(int flags) { Call("fldigi.terminate", flags); }

        public string Modem_Get_Name() { return Call<string>("modem.get_name"); }
        public int Modem_Get_ID() { return Call<int>("modem.get_id"); }
        public int Modem_Get_Max_ID() { return Call<int>("modem.get_max_id"); }
        public string Modem_Set_By_Name(string name) { return Call<string>("modem.set_by_name", name); }
        public int Modem_Set_By_ID(int id) { return Call<int>("modem.set_by_id", id); }
        public int Modem_Set_Carrier(int carrier) { return Call<int>("modem.set_carrier", carrier); }
        public int Modem_Get_Carrier() { return Call<int>("modem.get_carrier"); }
        public int Modem_Get_AFC_Search_Range() { return Call<int>("modem.get_afc_search_range"); }
        public int Modem_Set_AFC_Search_Range(int range) { return Call<int>("modem.set_afc_search_range", range); }
        public int Modem_Inc_AFC_Search_Range(int increment) { return Call<int>("modem.inc_afc_search_range", increment); }
        public int Modem_Get_Bandwidth() { return Call<int>("modem.get_bandwidth"); }
        public int Modem_Set_Bandwidth(int bandwidth) { return Call<int>("modem.set_bandwidth", bandwidth); }
        public int Modem_Inc_Bandwidth(int increment) { return Call<int>("modem.inc_bandwidth", increment); }
        public double Modem_Get_Quality() { return Call<double>("modem.get_quality"); }
        public void Modem_Search_Up() { Call("modem.search_up"); }
        public void Modem_Search_Down() { Call("modem.search_down"); }

        public string Main_Get_Status1() { return Call<string>("main.get_status1"); }
        public string Main_Get_Status2() { return Call<string>("main.get_status2"); }
        public string Main_Get_WF_Sideband() { return Call<string>("main.get_wf_sideband"); }
        public void Main_Set_WF_Sideband(string sideband) { Call("main.set_wf_sideband", sideband); }
        public double Main_Get_Frequency() { return Call<double>("main.get_frequency"); }
        public double Main_Set_Frequency(double frequency) { return Call<double>("main.set_frequency", frequency); }
        public double Main_Inc_Frequency(double increment) { return Call<double>("main.inc_frequency", increment); }
        public bool Main_Get_AFC() { return Call<bool>("main.get_afc"); }
        public bool Main_Set_AFC(bool state) { return Call<bool>("main.set_afc", state); }
        public bool Main_Toggle_AFC() { return Call<bool>("main.toggle_afc"); }
        public bool Main_Get_Squelch() { return Call<bool>("main.get_squelch"); }
        public bool Main_Set_Squelch(bool state) { return Call<bool>("main.set_squelch", state); }
        public bool Main_Toggle_Squelch() { return Call<bool>("main.toggle_squelch"); }
        public double Main_Get_Squelch_Level() { return Call<double>("main.get_squelch_level"); }
        public double Main_Set_Squelch_Level(double level) { return Call<double>("main.set_squelch_level", level); }
        public double Main_Inc_Squelch_Level(double increment) { return Call<double>("main.inc_squelch_level", increment); }
        public bool Main_Get_Reverse() { return Call<bool>("main.get_reverse"); }
        public bool Main_Set_Reverse(bool state) { return Call<bool>("main.set_reverse", state); }
        public bool Main_Toggle_Reverse() { return Call<bool>("main.toggle_reverse"); }
        public bool Main_Get_Lock() { return Call<bool>("main.get_lock"); }
        public bool Main_Set_Lock(bool state) { return Call<bool>("main.set_lock", state); }
        public bool Main_Toggle_Lock() { return Call<bool>("main.toggle_lock"); }
        public string Main_Get_TRX_Status() { return Call<string>("main.get_trx_status"); }
        public void Main_TX() { Call("main.tx"); }
        public void Main_RX() { Call("main.rx"); }
        public void Main_Tune() { Call("main.tune"); }
        public void Main_Set_RSID(bool state) { Call("main.set_rsid", state); }
        public void Main_Abort() { Call("main.abort"); }
        public int Main_Get_Max_Macro_ID() { return Call<int>("main.get_max_macro_id"); }
        public void Main_Run_Macro(int id) { Call("main.run_macro", id); }

        public string Log_Get_Frequency() { return Call<string>("log.get_frequency"); }
        public string Log_Get_Time_On() { return Call<string>("log.get_time_on"); }
        public string Log_Get_Time_Off() { return Call<string>("log.get_time_off"); }
        public string Log_Get_Call() { return Call<string>("log.get_call"); }
        public string Log_Get_Name() { return Call<string>("log.get_name"); }
        public string Log_Get_RST_In() { return Call<string>("log.get_rst_in"); }
        public string Log_Get_RST_Out() { return Call<string>("log.get_rst_out"); }
        public string Log_Get_Serial_Number() { return Call<string>("log.get_serial_number"); }
        public string Log_Get_State() { return Call<string>("log.get_state"); }
        public string Log_Get_Province() { return Call<string>("log.get_province"); }
        public string Log_Get_Country() { return Call<string>("log.get_country"); }
        public string Log_Get_QTH() { return Call<string>("log.get_qth"); }
        public string Log_Get_Band() { return Call<string>("log.get_band"); }
        public string Log_Get_Notes() { return Call<string>("log.get_notes"); }
        public string Log_Get_Locator() { return Call<string>("log.get_locator"); }
        public string Log_Get_AZ() { return Call<string>("log.get_az"); }
        public void Log_Clear() { Call("log.clear"); }
        public void Log_Set_Call(string call) { Call("log.set_call", call); }

        public void Rig_Set_Frequency(double frequency) { Call("rig.set_frequency", frequency); }
        public void Rig_Set_Mode(string mode) { Call("rig.set_mode", mode); }
        public void Rig_Release_Control() { Call("rig.release_control"); }
        public void Rig_Take_Control() { Call("rig.take_control"); }

        public int Text_Get_RX_Length() { return Call<int>("text.get_rx_length"); }
        public string Text_Get_RX(int start, int length) { return Call<string>("text.get_rx", start, length); }
        public void Text_Clear_RX() { Call("text.clear_rx"); }
        public void Text_Add_TX(string text) { Call("text.add_tx", text); }
        public void Text_Add_TX_Bytes(string text) { Call("text.add_tx_bytes", Encoding.UTF8.GetBytes(text)); }
        public void Text_Clear_TX() { Call("text.clear_tx"); }
        public string RX_Get_Data() { return Call<string>("rx.get_data"); }
        public string TX_Get_Data() { return Call<string>("tx.get_data"); }

        public bool Spot_Get_Auto() { return Call<bool>("spot.get_auto"); }
        public bool Spot_Set_Auto(bool state) { return Call<bool>("spot.set_auto", state); }
        public bool Spot_Toggle_Auto() { return Call<bool>("spot.toggle_auto"); }
        public int Spot_PSKrep_Get_Count() { return Call<int>("spot.pskrep.get_count"); }
    }
}

namespace TGG_LIB.FLDIGI
{
    /// <summary>The other library's name for the same client; the logger hands one where the other is expected.</summary>
    public class FLDIGI : IXDENIA_LIB.FLDIGI.FLDIGI { }
}

/*
 * Three plain integer enums give names to codes. They hold no logic, so each member's explicit
 * value is the integer that a cast to int yields, and renumbering a member changes that integer.
 */
namespace XMMTLib
{
    /// <summary>
    /// MMT_MSG numbers its members without gaps from 0 (MMTMSG_NULL) to 22 (MMTMSG_SAVEPROFILE).
    /// For example, (int)MMT_MSG.MMTMSG_SETFREQ is 9.
    /// </summary>
    public enum MMT_MSG
    {
        
        MMTMSG_NULL = 0,
        
        MMTMSG_CHAR = 1,
        
        MMTMSG_PTT = 2,
        
        MMTMSG_COMMON = 3,
        
        MMTMSG_CLEARFIFO = 4,
        
        MMTMSG_SETSWITCH = 5,
        
        MMTMSG_SETVIEW = 6,
        
        MMTMSG_CHARTXW = 7,
        
        MMTMSG_WRITETXW = 8,
        
        MMTMSG_SETFREQ = 9,
        
        MMTMSG_SETBAUD = 10,
        
        MMTMSG_SETSQ = 11,
        
        MMTMSG_SETNOTCH = 12,
        
        MMTMSG_SETDEFFREQ = 13,
        
        MMTMSG_SETPTTTIMER = 14,
        
        MMTMSG_SETTNCTYPE = 15,
        
        MMTMSG_SETPRIORITY = 16,
        
        MMTMSG_SETLENGTH = 17,
        
        MMTMSG_SETRESO = 18,
        
        MMTMSG_SETLPF = 19,
        
        MMTMSG_GETPROFILENAME = 20,
        
        MMTMSG_LOADPROFILE = 21,
        
        MMTMSG_SAVEPROFILE = 22,
    }
    
    /// <summary>
    /// MMT_COM runs without gaps from 240 to 253. Every value fits in one unsigned byte, and none
    /// falls in the 0 to 22 range of MMT_MSG.
    /// </summary>
    public enum MMT_COM
    {
        
        TNC_PTTON = 240,
        
        TNC_PTTOFF = 241,
        
        TNC_PTTFLUSH = 242,
        
        TNC_CLEARBUF = 243,
        
        TNC_AFCON = 244,
        
        TNC_AFCOFF = 245,
        
        TNC_NETON = 246,
        
        TNC_NETOFF = 247,
        
        TNC_REVON = 248,
        
        TNC_REVOFF = 249,
        
        TNC_HAM = 250,
        
        TNC_ECHOON = 251,
        
        TNC_ECHOOFF = 252,
        
        TNC_CANCELPTTFLUSH = 253,
    }
    
    /// <summary>
    /// MMT_NMMT runs without gaps from 0 to 19. Its stem matches the pNMMT parameters of DrawByNMMT
    /// and UpdateByNMMT, which take a ref int.
    /// </summary>
    public enum MMT_NMMT
    {
        
        xt_markfreq = 0,
        
        xt_spacefreq = 1,
        
        xt_siglevel = 2,
        
        xt_sqlevel = 3,
        
        xt_txbuflen = 4,
        
        xt_codeswitch = 5,
        
        xt_codeview = 6,
        
        xt_notch1 = 7,
        
        xt_notch2 = 8,
        
        xt_baud = 9,
        
        xt_bitlength = 10,
        
        xt_txwlen = 11,
        
        xt_sampfreq = 12,
        
        xt_demfreq = 13,
        
        xt_radiofreq = 14,
        
        xt_modetnc = 15,
        
        xt_fig = 16,
        
        xt_defmark = 17,
        
        xt_defshift = 18,
        
        /// <summary>
        /// xt_Reserved is the last member, at 19, so the enum has 20 members including it.
        /// </summary>
        xt_Reserved = 19,
    }
}

/*
 * Holds the user that Itf.Init sets and Itf.CreateXML sends.
 */
using IxsaLix.Types;
using Microsoft.VisualBasic;

namespace ServerRequestManager
{
    sealed class MeGlob
    {
        static public User user;
    }
}

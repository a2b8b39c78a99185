// Stand-in for the InTheHand device library: the registration check and the device owner.
// The check refuses every key; the owner is the user logged in on this machine.
using System;

namespace InTheHand
{
    public class Registration
    {
        public static bool Check(byte[] product, string key)
        {
            return false;
        }
    }

    public class Owner
    {
        public string Name { get { return Environment.UserName; } }
    }
}

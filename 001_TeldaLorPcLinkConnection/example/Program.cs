// Finds a meter through an ISSC Bluetooth dongle, connects to it by its address and reads its
// model code. Usage: DongleExample COM8 (the dongle's port, opened relative to the current folder).
using System;
using TeldaLor.PcLink.Connection;

class DongleExample
{
    static int Main(string[] args)
    {
        ISSCDongleConnection dongle = new ISSCDongleConnection(args.Length > 0 ? args[0] : "COM8", string.Empty, 5);
        dongle.DiscoveryTimeOut = 3000;
        if (!dongle.preDiscovery() || !dongle.discovery()) { Console.WriteLine("no meter found"); return 1; }
        dongle.stopDiscovery();
        foreach (MacInfo m in dongle.getMacList) Console.WriteLine("found " + m.deviceName + " " + m.macAds);

        dongle.connectMac = dongle.getMacList[0].macAds;
        if (!dongle.ConnectMeter()) { Console.WriteLine("cannot connect"); return 1; }
        byte[] answer = dongle.SendAndReceive(new byte[] { 0x51, 0x24, 0, 0, 0, 0, 0xA3 }, 8, 1);
        Console.WriteLine(answer == null ? "no answer" : "model code " + answer[2].ToString("X2") + answer[3].ToString("X2"));
        dongle.DisconnectBluetooth();
        return answer == null ? 1 : 0;
    }
}

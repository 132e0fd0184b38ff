// Stands in for the hardware licence dongle's COM object PLDONGLE.CDongle. No dongle can be
// attached here, so creating the object fails as the COM object does when it cannot be made
// (error 429); the core turns that into its NO_DONGLE_INSTALLED message.
using System;
using System.Runtime.InteropServices;

namespace PLDONGLE
{
    public interface CDongle
    {
        void Verify(object VerifyWith);
        void VerifyCompany(object VerifyWith);
        DateTime ExpiresOn { get; }
    }

    public class CDongleClass : CDongle
    {
        // 0x800A01AD: "ActiveX component can't create object" (429).
        private const int CantCreateObject = unchecked((int)0x800A01AD);

        public CDongleClass() => throw NoDongle();

        public void Verify(object VerifyWith) => throw NoDongle();
        public void VerifyCompany(object VerifyWith) => throw NoDongle();
        public DateTime ExpiresOn => throw NoDongle();

        private static COMException NoDongle() => new COMException("No licence dongle is attached to this workstation.", CantCreateObject);
    }
}

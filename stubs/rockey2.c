/*
 * Stand-in for the ROCKEY2 USB licence dongle library (ROCKEY2x86.DLL / ROCKEY2x64.DLL),
 * which is Windows-only. Built as libROCKEY2x86.DLL.so and libROCKEY2x64.DLL.so so that
 * Mono finds it beside the exe. It always answers that no dongle is present, so
 * PublicModule.CheckDongle refuses with the program's own message: nothing here lets the
 * licence check pass.
 */
#define RY2ERR_NO_SUCH_DEVICE (-1609564159)

int RY2_Find(void) { return 0; }

int RY2_Open(int mode, int uid, int *hid)
{
    (void)mode; (void)uid;
    if (hid) *hid = 0;
    return RY2ERR_NO_SUCH_DEVICE;
}

void RY2_Close(int handle) { (void)handle; }

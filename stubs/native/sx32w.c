/* Stand-in for sx32w.dll, the driver of the SuperPro security key (a device).
   No key is attached to this machine: every call answers as the driver answers when it finds
   no key. Formatting and initialising the packet succeed; finding a unit, and every read,
   query, write and decrement, fail and fill nothing. Nothing makes it answer otherwise. */

#define STATUS_OK 0
#define STATUS_UNIT_NOT_FOUND 3

short RNBOsproFormatPacket(void *packet, int *size) { return STATUS_OK; }
short RNBOsproInitialize(void *packet) { return STATUS_OK; }
short RNBOsproFindFirstUnit(void *packet, int developerId) { return STATUS_UNIT_NOT_FOUND; }
short RNBOsproRead(void *packet, int address, int *data) { return STATUS_UNIT_NOT_FOUND; }
short RNBOsproQuery(void *packet, short address, void *query, void *response,
                    long long *response32, short length) { return STATUS_UNIT_NOT_FOUND; }
short RNBOsproWrite(void *packet, int writePassword, short address, int data,
                    unsigned char accessCode) { return STATUS_UNIT_NOT_FOUND; }
short RNBOsproDecrement(void *packet, int writePassword, short address) { return STATUS_UNIT_NOT_FOUND; }

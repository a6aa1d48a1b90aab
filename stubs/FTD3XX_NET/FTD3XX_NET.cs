// Stand-in for FTD3XX_NET, the .NET wrapper of the FTDI USB 3 driver through which some radios
// stream IQ samples. No such device or driver is here: the list of devices is empty and every
// device call answers FT_DEVICE_NOT_FOUND.
using System.Collections.Generic;
using System.Threading;

namespace FTD3XX_NET
{
    public class FTDI
    {
        public enum FT_STATUS
        {
            FT_OK = 0, FT_INVALID_HANDLE, FT_DEVICE_NOT_FOUND, FT_DEVICE_NOT_OPENED, FT_IO_ERROR,
            FT_INSUFFICIENT_RESOURCES, FT_INVALID_PARAMETER, FT_INVALID_BAUD_RATE, FT_DEVICE_NOT_OPENED_FOR_ERASE,
            FT_DEVICE_NOT_OPENED_FOR_WRITE, FT_FAILED_TO_WRITE_DEVICE, FT_EEPROM_READ_FAILED, FT_EEPROM_WRITE_FAILED,
            FT_EEPROM_ERASE_FAILED, FT_EEPROM_NOT_PRESENT, FT_EEPROM_NOT_PROGRAMMED, FT_INVALID_ARGS,
            FT_NOT_SUPPORTED, FT_NO_MORE_ITEMS, FT_TIMEOUT, FT_OPERATION_ABORTED, FT_RESERVED_PIPE,
            FT_INVALID_CONTROL_REQUEST_DIRECTION, FT_INVALID_CONTROL_REQUEST_TYPE, FT_IO_PENDING,
            FT_IO_INCOMPLETE, FT_HANDLE_EOF, FT_BUSY, FT_NO_SYSTEM_RESOURCES, FT_DEVICE_LIST_NOT_READY,
            FT_DEVICE_NOT_CONNECTED, FT_INCORRECT_DEVICE_PATH, FT_OTHER_ERROR
        }

        public class FT_DEVICE_INFO
        {
            public uint Flags, Type, ID, LocId;
            public string SerialNumber = "", Description = "";
        }

        public FT_STATUS GetNumberOfDevicesConnected(ref uint numDevices) { numDevices = 0; return FT_STATUS.FT_OK; }
        public FT_STATUS CreateDeviceInfoList(ref uint numDevices) { numDevices = 0; return FT_STATUS.FT_OK; }
        public FT_STATUS GetDeviceInfoList(out List<FT_DEVICE_INFO> devices) { devices = new List<FT_DEVICE_INFO>(); return FT_STATUS.FT_OK; }
        public string GetSerialNumber(FT_DEVICE_INFO device) { return device.SerialNumber; }
        public string GetDescription(FT_DEVICE_INFO device) { return device.Description; }
        public FT_STATUS OpenBySerialNumber(string serialNumber) { return FT_STATUS.FT_DEVICE_NOT_FOUND; }
        public FT_STATUS Close() { return FT_STATUS.FT_OK; }
        public FT_STATUS ReadPipe(byte pipeId, byte[] buffer, int bufferLength, ref int bytesTransferred) { bytesTransferred = 0; return FT_STATUS.FT_DEVICE_NOT_OPENED; }
        public FT_STATUS WritePipeAsync(byte pipeId, byte[] buffer, int bufferLength, ref uint bytesTransferred, ref NativeOverlapped overlapped) { bytesTransferred = 0; return FT_STATUS.FT_DEVICE_NOT_OPENED; }
        public FT_STATUS WaitAsync(ref NativeOverlapped overlapped, ref uint bytesTransferred, bool wait) { return FT_STATUS.FT_DEVICE_NOT_OPENED; }
        public FT_STATUS AbortPipe(byte pipeId) { return FT_STATUS.FT_OK; }
    }
}

// Stand-in for the interop assembly of the outside wave record/play ActiveX control (namespace
// DorveLor, made by the type library importer): its dispatch interface and its events interface,
// with the members the AxHost wrapper in AxDorveLor calls. There is no COM here, so nothing
// implements _DN1MMV12Wave; the wrapper builds against it.
using System.Runtime.InteropServices;

namespace DorveLor
{
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DN1MMV12Wave
    {
        [DispId(1)] int RecordBitsPerSample { get; set; }
        [DispId(2)] int RecordSamplesPerSecond { get; set; }
        [DispId(3)] string PlayFileName { get; set; }
        [DispId(4)] string RecordFileName { get; set; }
        [DispId(5)] bool PlayAuto { get; set; }
        [DispId(6)] short RecordChannels { get; set; }
        [DispId(7)] int RecordDeviceIndex { get; set; }
        [DispId(8)] int RecordDeviceSourceIndex { get; set; }
        [DispId(9)] int PlayDeviceIndex { get; set; }
        [DispId(10)] int PlayMuteDeviceSourceIndex { get; set; }
        [DispId(11)] short RecordMaxLengthSeconds { get; set; }
        [DispId(12)] int SO2RBitsPerSample { get; set; }
        [DispId(13)] int SO2RSamplesPerSecond { get; set; }
        [DispId(14)] short SO2RChannels { get; set; }
        [DispId(15)] int SO2RDeviceIndex { get; set; }
        [DispId(16)] int SO2RDeviceSourceIndex { get; set; }
        [DispId(17)] short SO2RRouting { get; set; }
        [DispId(18)] string FileSaveErrorString { get; set; }
        [DispId(19)] short IsPlaying { get; set; }
        [DispId(20)] short RecordPeakLevel { get; set; }
        short Init();
        short StartRecord();
        short StopRecord();
        short StartPlay();
        short StopPlay();
        string GetDeviceList();
        string GetRecordingSourceListForDevice(short deviceIndex);
        string GetPlaySourceListForDevice(short deviceIndex);
        short StartSO2R();
        short StopSO2R();
        short SetSoundOut(short deviceIndex, short state);
        short SetSoundIn(short deviceIndex, short portIndex, short state);
    }

    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DN1MMV12WaveEvents
    {
        [DispId(1)] void PlayDone();
        [DispId(2)] void FileSaveError();
    }
}

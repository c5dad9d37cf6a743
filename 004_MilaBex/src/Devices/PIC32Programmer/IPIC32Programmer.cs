/*
 * Interface for a PIC32 programmer that initializes, sets modes, sends commands, transfers data
 * and instructions, drives MCLR, resets and releases.
 */
namespace MilaBex.Devices.PIC32Programmer
{
    public interface IPIC32Programmer
    {
        bool Intialize();

        void SetMode(uint length, uint mode);

        void SendCommand(uint length, uint command);

        uint XferData(uint length, uint data);

        uint XferFastData(uint data);

        void XferInstruction(uint instruction);

        void Release();

        void SetMclr(bool mclr);

        void Reset();
    }
}

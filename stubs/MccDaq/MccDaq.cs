// Stand-in for MccDaq (Measurement Computing Universal Library): only the members 003's RedLab
// plug-in calls. It simulates boards 0 and 1 (any other board number is absent): 8 analog inputs
// (4 in differential mode) reading a slow sine of 1 V plus 0.1 V per channel, and 8 digital lines
// whose directions and states are kept in memory.
using System;
using System.Collections.Generic;

namespace MccDaq
{
    public enum Range { Bip10Volts = 1, Bip5Volts = 0, Bip2Pt5Volts = 2, Bip2Volts = 14, Bip1Pt25Volts = 3, Bip1Volts = 4 }
    public enum AInputMode { Differential = 0, SingleEnded = 1 }
    public enum DigitalLogicState { Low = 0, High = 1 }
    public enum DigitalPortDirection { DigitalIn = 1, DigitalOut = 2 }
    public enum DigitalPortType { AuxPort = 1 }
    public enum VersionType { FwMain = 0 }

    public class ErrorInfo
    {
        public enum ErrorCode { NoErrors = 0, BadBoard = 1, BadAdChan = 11, BadRange = 4, BadBitNumber = 22 }
        public ErrorInfo(ErrorCode value, string message) { Value = value; Message = message; }
        public ErrorCode Value { get; }
        public string Message { get; }
        internal static readonly ErrorInfo Ok = new ErrorInfo(ErrorCode.NoErrors, "No error has occurred.");
    }

    internal class Board
    {
        public AInputMode Mode = AInputMode.SingleEnded;
        public int InMask = 0xFF;        // bit set = line is an input
        public int Out;                  // states driven on output lines
        public const int Bits = 8;
        public static readonly Dictionary<int, Board> All = new Dictionary<int, Board> { { 0, new Board() }, { 1, new Board() } };
    }

    public class BoardConfig
    {
        private readonly int num;
        internal BoardConfig(int num) { this.num = num; }
        public ErrorInfo GetAIMode(out AInputMode mode)
        {
            mode = AInputMode.SingleEnded;
            if (!Board.All.TryGetValue(num, out var b)) return MccBoard.NoBoard;
            mode = b.Mode;
            return ErrorInfo.Ok;
        }
        public ErrorInfo GetDeviceSerialNum(out string serial) { serial = string.Format("{0:X8}", 0x1D0A0 + num); return Board.All.ContainsKey(num) ? ErrorInfo.Ok : MccBoard.NoBoard; }
        /// <summary>
        /// In this stub the version is the fixed string "1.07" for every board and every version
        /// type, whereas the library reports what the device itself returns.
        /// </summary>
        public ErrorInfo GetDeviceVersion(VersionType type, out string version) { version = "1.07"; return Board.All.ContainsKey(num) ? ErrorInfo.Ok : MccBoard.NoBoard; }
        public ErrorInfo GetUserDeviceId(out string id) { id = "board" + num; return Board.All.ContainsKey(num) ? ErrorInfo.Ok : MccBoard.NoBoard; }
    }

    public class DioConfig
    {
        private readonly int num;
        internal DioConfig(int num) { this.num = num; }
        public ErrorInfo GetNumBits(int devNum, out int bits) { bits = Board.All.ContainsKey(num) ? Board.Bits : 0; return Board.All.ContainsKey(num) ? ErrorInfo.Ok : MccBoard.NoBoard; }
        public ErrorInfo GetDInMask(int devNum, out int mask)
        {
            mask = 0;
            if (!Board.All.TryGetValue(num, out var b)) return MccBoard.NoBoard;
            mask = b.InMask;
            return ErrorInfo.Ok;
        }
    }

    public class MccBoard
    {
        internal static readonly ErrorInfo NoBoard = new ErrorInfo(ErrorInfo.ErrorCode.BadBoard, "Invalid board number.");
        public MccBoard(int boardNum)
        {
            BoardNum = boardNum;
            BoardConfig = new BoardConfig(boardNum);
            DioConfig = new DioConfig(boardNum);
        }
        public int BoardNum { get; }
        public string BoardName => "USB-1208FS-" + BoardNum;
        public BoardConfig BoardConfig { get; }
        public DioConfig DioConfig { get; }

        private static double Span(Range range)
        {
            switch (range)
            {
                case Range.Bip10Volts: return 10; case Range.Bip5Volts: return 5; case Range.Bip2Pt5Volts: return 2.5;
                case Range.Bip2Volts: return 2; case Range.Bip1Pt25Volts: return 1.25; default: return 1;
            }
        }

        /// <summary>12-bit counts, 0 = -span, 4095 = +span; readings beyond the range are clipped.</summary>
        public ErrorInfo AIn(int chan, Range range, out short value)
        {
            value = 0;
            if (!Board.All.TryGetValue(BoardNum, out var b)) return NoBoard;
            if (chan < 0 || chan >= (b.Mode == MccDaq.AInputMode.Differential ? 4 : 8)) return new ErrorInfo(ErrorInfo.ErrorCode.BadAdChan, "Invalid A/D channel.");
            // This stub derives the reading from the clock (a 10-second sine plus 0.1 V per
            // channel) instead of sampling the board as the library does; for example, channel 2
            // at a sine peak gives 1.2 V, which at Bip1Volts clips to 1 V and yields 4095.
            double volts = Math.Sin(DateTime.Now.TimeOfDay.TotalSeconds * 2 * Math.PI / 10) + 0.1 * chan;
            double span = Span(range);
            volts = Math.Max(-span, Math.Min(span, volts));
            value = (short)Math.Round((volts + span) / (2 * span) * 4095);
            return ErrorInfo.Ok;
        }
        public ErrorInfo ToEngUnits(Range range, short value, out float volts)
        {
            double span = Span(range);
            volts = (float)(value / 4095.0 * 2 * span - span);
            return ErrorInfo.Ok;
        }
        public ErrorInfo AInputMode(MccDaq.AInputMode mode)
        {
            if (!Board.All.TryGetValue(BoardNum, out var b)) return NoBoard;
            b.Mode = mode;
            return ErrorInfo.Ok;
        }
        private ErrorInfo Bit(int bit, out Board b)
        {
            if (!Board.All.TryGetValue(BoardNum, out b)) return NoBoard;
            return bit < 0 || bit >= Board.Bits ? new ErrorInfo(ErrorInfo.ErrorCode.BadBitNumber, "Invalid bit number.") : ErrorInfo.Ok;
        }
        /// <summary>An output line reads what it drives; an input line reads low.</summary>
        public ErrorInfo DBitIn(DigitalPortType portType, int bitNum, out DigitalLogicState state)
        {
            state = DigitalLogicState.Low;
            var e = Bit(bitNum, out var b);
            if (e.Value != ErrorInfo.ErrorCode.NoErrors) return e;
            // Input lines always read low in this stub, whereas the library returns the level on
            // the pin; the portType argument is ignored here.
            if ((b.InMask & (1 << bitNum)) == 0 && (b.Out & (1 << bitNum)) != 0) state = DigitalLogicState.High;
            return e;
        }
        public ErrorInfo DBitOut(DigitalPortType portType, int bitNum, DigitalLogicState state)
        {
            var e = Bit(bitNum, out var b);
            if (e.Value != ErrorInfo.ErrorCode.NoErrors) return e;
            if (state == DigitalLogicState.High) b.Out |= 1 << bitNum; else b.Out &= ~(1 << bitNum);
            return e;
        }
        public ErrorInfo DConfigBit(DigitalPortType portType, int bitNum, DigitalPortDirection direction)
        {
            var e = Bit(bitNum, out var b);
            if (e.Value != ErrorInfo.ErrorCode.NoErrors) return e;
            if (direction == DigitalPortDirection.DigitalIn) b.InMask |= 1 << bitNum; else b.InMask &= ~(1 << bitNum);
            return e;
        }
    }
}

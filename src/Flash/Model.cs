/*
 * Flashes an Intel HEX image into the chip described by ChipInfo through an FTDI serial device,
 * using the chip bootloader's text command protocol. LoadHexFile parses the file into
 * FirmwareImage, with FirmwareMask marking every loaded byte. DownloadStart then opens the port,
 * patches the vector checksum and runs DownloadMain, which synchronizes, erases the sectors
 * holding data, writes them chunk by chunk through chip RAM and starts the code. State,
 * ErrorState, Message and ProgressValue are shared with the caller through callbacks posted on
 * SyncContext. DownloadCancel only changes State, which the download loops poll between steps.
 */
using System;
using System.IO;
using Microsoft.Win32;

namespace Flash
{
    internal partial class Model
    {
        // описываем необходимые структуры данных для хранения информации о чипе
        // и его конфигурации
        #region Models

        private struct ChipInfoStruct
        {
            public string PartNumber;
            /// <summary>
            /// Compared with the second line of the reply to the J command in VerifyChip.
            /// </summary>
            public string IdString;
            /// <summary>
            /// RAM address that W fills and that C copies from, sent as decimal text.
            /// </summary>
            public uint RamAddr;
            /// <summary>
            /// Bytes per RAM transfer and per flash write; every sector size in the layout is a
            /// multiple of it, so the write loop's offsets land exactly on 0.
            /// </summary>
            public int ChunkSize;
            public int NumSector;
            /// <summary>
            /// Sectors in ascending, contiguous order: eight of 4 KB, fourteen of 32 KB and five of
            /// 4 KB, 500 KB from address 0. That is 27 entries, matching NumSector, and it ends
            /// below MAX_MEMORY_SIZE. DownloadMain uses Layout.Length, not NumSector.
            /// </summary>
            public readonly SectorInfoStruct[] Layout;

            public ChipInfoStruct
                (
                string partNumber,
                string idString,
                uint ramAddr,
                int chunkSize,
                int numSector,
                SectorInfoStruct[] layout)
            {
                PartNumber = partNumber;
                IdString = idString;
                RamAddr = ramAddr;
                ChunkSize = chunkSize;
                NumSector = numSector;
                Layout = layout;
            }
        }

        /// <summary>
        /// One flash sector; its position in Layout is the sector number sent in the I, P, E and C
        /// commands.
        /// </summary>
        private struct SectorInfoStruct
        {
            public readonly int Address;
            public readonly int Size;

            public SectorInfoStruct(int address, int size)
            {
                Address = address;
                Size = size;
            }
        }

        #endregion //Models

        // количество попыток для выполнения определенных действий
        // using in ResetCmd(), VerifyChip(), BlankCheck(), EraseWritePrepare(),
        // EraseSector(), CopyToRam(), WriteSector(), Unlock()
        private const int RetryCount = 3;

        // количество попыток для синхронизации с чипом
        private const int RetrySynchCount = 100;

        /// <summary>
        /// Size of both image arrays. ParseHexLine, GetHexData, PutHexData and BytesWithinRange all
        /// reject addresses that reach this limit.
        /// </summary>
        public const int MAX_MEMORY_SIZE = 512*1024;

        // Data
        private static readonly SectorInfoStruct[] Lpc2148SectorsLayout = new[]
                                                                              {
                                                                                  new SectorInfoStruct(0, 4*1024) // 0
                                                                                  ,
                                                                                  new SectorInfoStruct(4*1024, 4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(8*1024, 4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(12*1024, 4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(16*1024, 4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(20*1024, 4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(24*1024, 4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(28*1024, 4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(32*1024, 32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(64*1024, 32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(96*1024, 32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(128*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(160*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(192*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(224*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(256*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(288*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(320*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(352*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(384*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(416*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(448*1024,
                                                                                                       32*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(480*1024,
                                                                                                       4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(484*1024,
                                                                                                       4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(488*1024,
                                                                                                       4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(492*1024,
                                                                                                       4*1024)
                                                                                  ,
                                                                                  new SectorInfoStruct(496*1024,
                                                                                                       4*1024
                                                                                      )
                                                                              };

        // chip configuration
        private ChipInfoStruct ChipInfo =
            new ChipInfoStruct(
                "LPC2148 (500k)"
                ,
                "67305253"
                ,
                1073742336
                ,
                4*1024
                ,
                27
                ,
                Lpc2148SectorsLayout
                );

        // variables
        private volatile char[] FirmwareImage = new char[MAX_MEMORY_SIZE];
        /// <summary>
        /// Holds 1 at each address loaded from the file or patched by PutHexData and 0 elsewhere.
        /// GetHexData reads unmarked bytes as 255, and BytesWithinRange uses this array alone to
        /// decide whether a sector or chunk needs work.
        /// </summary>
        private volatile char[] FirmwareMask = new char[MAX_MEMORY_SIZE];
        private byte[] ReadBuffer = new byte[64+6];
        /// <summary>
        /// Starts true; while set, SendCmd and ResetCmd expect the chip to send back each command
        /// line or ESC before its reply.
        /// </summary>
        private bool IsEcho = true;
        /// <summary>
        /// FTDI device handle; 0 means closed, and OpenSerialPort opens a device only while it is
        /// 0.
        /// </summary>
        private uint FtFile = 0;
        /// <summary>
        /// Bytes sent so far in the write phase; zeroed before the write loop and rolled back by
        /// CopyData when the chip asks for a resend.
        /// </summary>
        private int Xmited = 0;
        /// <summary>
        /// Denominator of the write-phase progress, set from LastAddrSeen in DownloadMain.
        /// </summary>
        private int ByteCount = 0;

        // public events
        public ProgressValueChangedDelegate ProgressValueChanged;
        public delegate void ProgressValueChangedDelegate(object o);
        public MessageChangedDelegate MessageChanged;
        public delegate void MessageChangedDelegate(object o);
        public StateChangedDelegate StateChanged;
        public delegate void StateChangedDelegate(object o);
        public ErrorStateChangedDelegate ErrorStateChanged;
        public delegate void ErrorStateChangedDelegate(object o);

        /// <summary>
        /// Assigned by Flasher; while null the properties still change but no callback is posted.
        /// </summary>
        public System.Threading.SynchronizationContext SyncContext;

        // variables to store properties
        private volatile Flasher.States state;
        private volatile Flasher.ErrorStates errorState;
        private volatile string message;
        private volatile int progress;
        
        // properties
        public Flasher.States State
        {
            get { return state; }
            private set
            {
                // Every assignment posts, even when the value is unchanged. Callbacks get null and
                // read the property back, so several callbacks queued in a burst may all see only
                // the latest value.
                state = value;
                if (SyncContext!=null && StateChanged != null)
                    SyncContext.Post(StateChanged.Invoke, null);
            }
        }

        public Flasher.ErrorStates ErrorState
        {
            get { return errorState; }
            private set
            {
                errorState = value;
                if (SyncContext!=null && ErrorStateChanged != null)
                    SyncContext.Post(ErrorStateChanged.Invoke, null);
            }
        }

        public string Message
        {
            get { return message; }
            private set
            {
                message = value;
                if (SyncContext!=null && MessageChanged != null)
                    SyncContext.Post(MessageChanged.Invoke, null);
            }
        }

        /// <summary>
        /// Runs from 0 to 1000: 10, 20 and 30 while synchronizing, 30 to 150 during the erase, 150
        /// to 1000 during the write, 1000 at the end and 0 after a cancel.
        /// </summary>
        public int ProgressValue
        {
            get { return progress; }
            set
            {
                progress = value;
                if (SyncContext != null && ProgressValueChanged != null)
                    SyncContext.Post(ProgressValueChanged.Invoke, null);
            }
        }

        // throws exceptions
        public void DownloadStart(uint port)
        {
            // reset errors
            ErrorState = Flasher.ErrorStates.NO_ERROR;

            // check, if there is a hexfile is loaded
            if (State == Flasher.States.INIT)
            {
                // INIT means no load has succeeded, or the last one failed; LOADED, APPLIED,
                // CANCELED and ERROR all allow a new run. The message reaches Flasher.Comment
                // through DownloadStartThread.
                State = Flasher.States.ERROR;
                ErrorState = Flasher.ErrorStates.FILE_NOT_FOUND;
                throw new System.Exception("Файл не загружен");
            }

            // try to connect device
            State = Flasher.States.CONNECTING;
            if (!OpenSerialPort(port))
            {
                // OpenSerialPort can fail after the device was already opened, so the handle is
                // released here as well.
                CloseSerialPort();
                State = Flasher.States.ERROR;
                ErrorState = Flasher.ErrorStates.DEVICE_NOT_FOUND;
                throw new System.Exception("Прибор не найден");
            }

            DownloadStatus dloadStatus;
            try
            {
                // Patches the loaded image before flashing. Repeated downloads produce the same
                // word, because the patched word is left out of its own sum.
                MakeArmInterruptVector();

                //
                // Flash
                //
                dloadStatus = DownloadMain();
            }
            finally
            {
                // close device port in any case
                CloseSerialPort();
            }

            // A cancelled DownloadMain returns ERROR, so this check must come before the switch:
            // it reports CANCELED without throwing. A cancel that arrives after the last write,
            // while the code is being started, is also reported this way.
            if (State == Flasher.States.CANCELLING)
            {
                State = Flasher.States.CANCELED;
                Message = "Отменено пользователем";
                ProgressValue = 0;
                return;
            }

            // Set for success and for both failures, before the switch decides whether to throw.
            ProgressValue = 1000;
            switch (dloadStatus)
            {
                case DownloadStatus.SUCCESS: 
                    State = Flasher.States.APPLIED;
                    ErrorState = Flasher.ErrorStates.NO_ERROR;
                    Message = "Завершено";
                    break;
                case DownloadStatus.ERROR:
                    State = Flasher.States.ERROR;
                    ErrorState = Flasher.ErrorStates.DOWNLOAD_ERROR;
                    throw new System.Exception("Ошибка загрузки");
                case DownloadStatus.SYNC_FAILED:
                    State = Flasher.States.ERROR;
                    ErrorState = Flasher.ErrorStates.SYNC_FAILED;
                    throw new System.Exception("Связь не установлена");
            }
        }

        public void DownloadCancel()
        {
            // In any other state the call does nothing. The State write is the only signal, so a
            // cancel during Synchronize, including its retry loop, takes effect only after
            // Synchronize returns.
            if (State == Flasher.States.CONNECTING ||
                State == Flasher.States.SYNCHRONIZING ||
                State == Flasher.States.APPLYING)
            {
                State = Flasher.States.CANCELLING;
                Message = "Отмена";
            }
        }

        public Model()
        {
            // SyncContext is still null here, so this initial state posts no callback.
            State = Flasher.States.INIT;
        }

        // состояние загрузки
        private enum DownloadStatus
        {
            SUCCESS,
            ERROR,
            SYNC_FAILED
        }

        // основная функция загрузки
        private DownloadStatus DownloadMain()
        {
            // Reset here and increased before the write loop, so each download starts its progress
            // count from zero.
            ByteCount = 0;
            ProgressValue = 0;

            // do sync up, unless cancelled while connecting
            if (State == Flasher.States.CANCELLING)
            {
                // Catches a cancel that arrived while the port was being opened.
                return DownloadStatus.ERROR;
            }
            State = Flasher.States.SYNCHRONIZING;

            // obtain the number of used sectors
            int numSectorUsed = 0;
            // Counts the sectors whose start is at or below the highest loaded address. Example:
            // LastAddrSeen 36864 takes sectors 0 to 7 and sector 8 (start 32768), then stops at
            // sector 9 (start 65536), giving 9.
            while (numSectorUsed < ChipInfo.Layout.Length &&
                   ChipInfo.Layout[numSectorUsed].Address <= LastAddrSeen)
            {
                numSectorUsed++;
            }

            Message = "Инициализация";

            // synchronize with chip
            if (!Synchronize())
            {
                return DownloadStatus.SYNC_FAILED;
            }

            if (State == Flasher.States.CANCELLING)
            {
                return DownloadStatus.ERROR;
            }

            //
            // Erase all sectors in the layout
            //

            // variable to store erase subresult
            BlackStatus status;

            // mark current state to abort
            State = Flasher.States.APPLYING;

            // Erases in ascending order. Only sectors containing marked bytes are touched, and
            // blank ones are skipped after a blank check.
            for (int numSector = 0; numSector < numSectorUsed; numSector++)
            {
                Message = "Очистка сектора " + numSector.ToString("D");

                // чистим только сектора, которые содержат новые данные в области флэша
                if (BytesWithinRange(ChipInfo.Layout[numSector].Address, ChipInfo.Layout[numSector].Address + ChipInfo.Layout[numSector].Size - 1))
                {
                    // Sector 0 skips the blank check and counts as not blank. Because
                    // MakeArmInterruptVector marks bytes 20 to 23, sector 0 holds data and is
                    // prepared and erased on every download.
                    status = BlackStatus.NOT_BLACK;
                    if (numSector != 0)
                    {
                        // Проверяем, не пустой ли сектор
                        status = BlankCheck(numSector);
                        // A failed blank check ends the whole download with ERROR; no further
                        // sectors are erased.
                        if (status == BlackStatus.ERROR)
                        {
                            return DownloadStatus.ERROR;
                        }
                    }

                    // чистим nonblack секторы
                    if (status == BlackStatus.NOT_BLACK)
                    {
                        // A prepare (P) has to come before each erase and again before each write
                        // below.
                        if (!EraseWritePrepare(numSector))
                            return DownloadStatus.ERROR;

                        // Erase
                        if (!EraseSector(numSector))
                            return DownloadStatus.ERROR;
                    }
                }
                
                // The erase-phase progress moves only when ExtendedAddr is nonzero. Example: with
                // 9 sectors used, sector 3 gives 30 + 360 / 9 = 70.
                if (ExtendedAddr != 0)
                {
                    //
                    // progress
                    //

                    ProgressValue = 30 + (120 * (numSector)) / numSectorUsed;
                }


                // Cancel checkpoint once per sector, after any erase of that sector has finished.
                if (State == Flasher.States.CANCELLING)
                {
                    return DownloadStatus.ERROR;
                }
            }

            //
            // Write to all sectors in the layout
            //

            Xmited = 0;
            // The highest address plus one, rounded up to a whole chunk. Example: LastAddrSeen
            // 36864 gives (40960 / 4096) * 4096 = 40960.
            ByteCount += (((int)LastAddrSeen + ChipInfo.ChunkSize) / ChipInfo.ChunkSize) * ChipInfo.ChunkSize;
            // Write Loop
            for (int numSector = numSectorUsed - 1; numSector >= 0; numSector--)
            {
                // Walks the sectors from last to first and each sector's chunks from top to
                // bottom, so the chunk at address 0 is written last. For a 32 KB sector the
                // offsets are 28672, 24576, ... down to 0.
                for (int sectorOffset = ChipInfo.Layout[numSector].Size - ChipInfo.ChunkSize; sectorOffset >= 0; sectorOffset -= ChipInfo.ChunkSize)
                {
                    // Absolute flash address of this chunk. Chunks without any marked byte are
                    // skipped, but the cancel check still runs for them.
                    int byteNum = ChipInfo.Layout[numSector].Address + sectorOffset;

                    // записать необходимо только такую область,
                    // в которую будет что-то писать
                    if (BytesWithinRange(byteNum, byteNum + ChipInfo.ChunkSize - 1))
                    {
                        // Each chunk goes through three steps in order: W plus the data loads chip
                        // RAM, P prepares the sector, and C copies RAM into flash at this address.
                        Message = "Прошиваем адрес 0x" + byteNum.ToString("X4");

                        // Copy to RAM
                        if (!CopyToRam(byteNum))
                            return DownloadStatus.ERROR;


                        // Erase
                        if (!EraseWritePrepare(numSector))
                            return DownloadStatus.ERROR;

                        // Write Copy to Flash
                        if (!WriteSector(numSector, sectorOffset))
                            return DownloadStatus.ERROR;
                    }


                    // прерывание для возможности отмены прошивки
                    if (State == Flasher.States.CANCELLING)
                    {
                        // Cancel checkpoint after every chunk, whether it was written or skipped.
                        return DownloadStatus.ERROR;
                    }
                }
            }

            // запуск собственного кода в контроллере
            int version = GetVersion();
            // Reads the version from the loaded image, not from the chip. Both -1 (nothing loaded
            // at 0x40) and any value with the top bit set fail this test and start at 0x00.
            // BootCode's outcome does not change the SUCCESS result.
            if (version != -1 && version >= 0x02090000)
            {
                BootCode(0x80);
            }
            else
            {
                BootCode(0x00);
            }

            return DownloadStatus.SUCCESS;
        }

        // Private Part

        // синхронизация с чипом
        private bool Synchronize()
        {
            SyncStatus result;

            // первая синхронизация
            result = SyncStage1();
            // Stops as soon as the first stage fails; stage 2, stage 3, VerifyChip and Unlock are
            // not tried.
            if (result == SyncStatus.ERROR)
            {
                return false;
            }

            // условия для второй стадии синхронищации
            if (result == SyncStatus.SUCCESS)
            {
                // Only a SUCCESS reply needs stages 2 and 3. SYNCHRONIZED means SyncStage1 already
                // found the chip answering commands, so those stages and the 10 and 20 progress
                // steps are skipped.
                ProgressValue = 10;
                // вторая стадия синхронизации
                if (!SyncStage2())
                {
                    return false;
                }

                ProgressValue = 20;
                // третья стадия синхронизации
                if (!SyncStage3())
                {
                    return false;
                }
            }
            
            // Both paths end in VerifyChip and Unlock, so on the SYNCHRONIZED path VerifyChip runs
            // a second time.
            ProgressValue = 30;

            // отсылаем запрос чипу на информацию о чипе
            return VerifyChip() && Unlock();
        }

        private enum SyncStatus
        {
            SUCCESS,
            ERROR,
            SYNCHRONIZED
        }

        private SyncStatus SyncStage1()
        {
            // The single-character command buffer is reused by the retry loop below.
            char[] cmd = { '?' }, buff;
            int sendNum = 0;
            int cnt;

            // Clears stale bytes so the first character read is the reply to this '?'.
            PurgeSerialPort();
            // чипу отправится синхронизаирвующая команда
            if (!WriteSerialPort(cmd))
            {
                return SyncStatus.ERROR;
            }

            // проверяем первый символ, возвращенный контроллером
            if (!ReadSerialPort(out buff, 0x01))
            {
                return SyncStatus.ERROR;
            }

            // The first returned character decides how the connection is probed.
            switch (buff[0])
            {
                // A '?' coming back is the echo of the sent character.
                case '?':
                    // читаем число символов в выходном буфере FTDI
                    if (FTDI.FT_GetQueueStatus(FtFile, out cnt) != FTDI.FtStatus.Ok)
                        return SyncStatus.ERROR;

                    // More bytes waiting after the echo means the chip also answered. The 14
                    // passed here is the length of "Synchronized\r\n", which CharsEquals requires
                    // to match exactly.
                    if (cnt != 0)
                    {
                        //
                        // we seem to have received our echo
                        //

                        if (ReadSerialPort(out buff, 0x0E) &&
                            CharsEquals(buff, "Synchronized\r\n".ToCharArray()))
                        {
                            return SyncStatus.SUCCESS;
                        }
                        break;
                    }
                    else
                    {
                        // Nothing else waiting: an ESC is sent, and if it comes back and
                        // VerifyChip succeeds the chip is treated as already synchronized.
                        char[] data = { '\x1B' };
                        // отправляем символ ESC
                        if (!WriteSerialPort(data))
                        {
                            return SyncStatus.ERROR;
                        }

                        // читаем ответ, должно прийти тоже ESC
                        if (!ReadSerialPort(out buff, 0x01))
                            return SyncStatus.ERROR;

                        if (buff[0] == '\x1B' && VerifyChip())
                        {
                            // синхронизация осуществлена
                            // переходим ко второй стадии синхронизации
                            return SyncStatus.SYNCHRONIZED;
                        }

                        break;
                    }
                // 'S' is the first character of the reply, so only the remaining 13 characters are
                // read and compared.
                case 'S':
                    // читаем сообщение, возвращенное контроллером
                    if (ReadSerialPort(out buff, 0x0D) &&
                        CharsEquals(buff, "ynchronized\r\n".ToCharArray()))
                    {
                        return SyncStatus.SUCCESS;
                    }
                    break;

                // Any other first character: if more bytes are waiting, one line is read and
                // accepted when it ends in "Synchronized".
                default:
                    // был отправлен неизвестный чипу символ
                    if (FTDI.FT_GetQueueStatus(FtFile, out cnt) != FTDI.FtStatus.Ok)
                        return SyncStatus.ERROR;

                    if (cnt != 0)
                    {
                        // последняя синхронизация завершилась успехом?
                        string buf;
                        if (ReadSerialPortLine(out buf) && buf.Length >= 12 &&
                            buf.Substring(buf.Length - 12, 12) == "Synchronized")
                        {
                            return SyncStatus.SUCCESS;
                        }
                    }
                    break;
            }

            // синхронизация не была завершена успешно
            // -> отсылаем запросы синхронизации до тех пор,
            // -> пока не получим ответ или пока не подойдет
            // -> количество попыток
            cmd[0] = '?';
            // Fallback of up to RetrySynchCount attempts, each starting from a purged port. A
            // wrong reply counts as one attempt, but a failed write or read ends the method with
            // ERROR at once.
            while (sendNum < RetrySynchCount)
            {
                PurgeSerialPort();
                // отправляем символ '?'
                if (!WriteSerialPort(cmd))
                {
                    return SyncStatus.ERROR;
                }

                // читаем ответ от чипа
                if (!ReadSerialPort(out buff, 0x01))
                {
                    return SyncStatus.ERROR;
                }

                // если все идет нормально, чип ответит на символ
                // '?' одним символом 'S'... ждем ответ и выходим из
                // цикла
                if (buff[0] == 'S' &&
                    ReadSerialPort(out buff, 0x0D) &&
                    CharsEquals(buff, "ynchronized\r\n".ToCharArray()))
                {
                    // синхронизация выполнена успешно
                    return SyncStatus.SUCCESS;
                }

                sendNum++;
            }
            return SyncStatus.ERROR;
        }

        // отсылаем Synchronized синхронизация проведена?
        private bool SyncStage2()
        {
            string line;
            // Sends the word back and requires an "OK" line; SendCmd has already consumed the
            // echo.
            if (SendCmd("Synchronized") && ReadSerialPortLine(out line) && line == "OK")
            {
                return true;
            }
            return false;
        }

        // отсылаем Crystal frequency in kHz
        private bool SyncStage3()
        {
            string line;
            // Accepted only when the reply line is exactly "OK".
            if (SendCmd("12000") && ReadSerialPortLine(out line) && line == "OK")
            {
                return true;
            }
            return false;
        }

        // чип запрашивает код
        private bool VerifyChip()
        {
            // Up to RetryCount tries. A success needs the reply "0" followed by a line equal to
            // IdString. Any other outcome sends ESC through ResetCmd before retrying, and a failed
            // reset returns false immediately.
            for (int i = 0; i < RetryCount; i++)
            {
                string line;
                if (SendCmd("J") && ReadSerialPortLine(out line))
                {
                    switch (line)
                    {
                        case "0":
                            if (ReadSerialPortLine(out line) && line == ChipInfo.IdString)
                                return true;
                            break;
                    }
                }
                // отправляем ESC
                if (!ResetCmd())
                {
                    return false;
                }
            }
            return false;
        }

        // разлочка в случае если мы не вышли из отладочного режима
        private bool Unlock()
        {
            for (int i = 0; i < RetryCount; i++)
            {
                // код разблокировки 23130
                string line;
                // Succeeds only on the reply "0"; otherwise it resets and retries like VerifyChip.
                if (SendCmd("U 23130") && ReadSerialPortLine(out line) && line=="0")
                {
                    return true;
                }
                if (!ResetCmd())
                {
                    return false;
                }
            }
            return false;
        }

        //
        // Flash configuration
        // BlankCheck, EraseWritePrepare, EraseSector, CopyToRam, CopyData, WriteSector
        private enum BlackStatus
        {
            BLACK,
            ERROR,
            NOT_BLACK
        }

        // BlankCheck
        private BlackStatus BlankCheck(int sector)
        {
            // The command names the same sector as both first and last; for sector 5 it is "I 5
            // 5".
            string cmd = "I " + sector.ToString("D") + " " + sector.ToString("D");
            // Retries here go without a ResetCmd between attempts.
            for (int i = 0; i < RetryCount; i++)
            {
                string line;
                if (SendCmd(cmd) && ReadSerialPortLine(out line))
                {
                    switch (line)
                    {
                        // success
                        case "0":
                            // A "0" reply means the sector is blank, so DownloadMain skips its
                            // erase.
                            return BlackStatus.BLACK;

                        // A reply of 8 counts as not blank and is followed by two more lines, read
                        // and discarded. If they cannot be read, the command is tried again.
                        case "8":
                            if (ReadSerialPortLine(out line) && ReadSerialPortLine(out line))
                                return BlackStatus.NOT_BLACK;
                            break;
                    }
                }
            }
            return BlackStatus.ERROR;
        }

        // EraseWritePrepare
        private bool EraseWritePrepare(int sector)
        {
            // Prepares a single sector, for example "P 3 3", and accepts only the reply "0".
            string cmd = "P " + sector.ToString("D") + " " + sector.ToString("D");
            for (int i = 0; i < RetryCount; i++)
            {
                string line;
                if (SendCmd(cmd) && ReadSerialPortLine(out line) && line == "0")
                {
                    return true;
                }
                if (!ResetCmd())
                {
                    return false;
                }
            }
            return false;
        }

        // EraseSector
        private bool EraseSector(int sector)
        {
            // Erases a single sector, for example "E 3 3", with the same retry and reset pattern
            // as EraseWritePrepare.
            string cmd = "E " + sector.ToString("D") + " " + sector.ToString("D");
            for (int i = 0; i < RetryCount; i++)
            {
                string line;
                if (SendCmd(cmd) && ReadSerialPortLine(out line) && line == "0")
                {
                    return true;
                }
                if (!ResetCmd())
                {
                    return false;
                }
            }
            return false;
        }

        // копирует данные с компьютера в оперативку контроллера
        private bool CopyToRam(int address)
        {
            // Sent as "W <RamAddr> <ChunkSize>" in decimal. Only after a "0" reply is the data
            // streamed. If the command or CopyData fails, the chip is reset and the whole chunk is
            // sent again from the same address.
            string cmd = "W " + ChipInfo.RamAddr.ToString("D") + " " + ChipInfo.ChunkSize.ToString("D");
            for (int i = 0; i < RetryCount; i++)
            {
                string line;
                if (SendCmd(cmd) && ReadSerialPortLine(out line) && line == "0")
                {
                    if (CopyData(address))
                        return true;
                }
                if (!ResetCmd())
                {
                    return false;
                }
            }
            return false;
        }

        // Copying chunk of memory
        private bool CopyData(int address)
        {
            // The restart values mark the start of the last block the chip acknowledged.
            int bytesToDownload = ChipInfo.ChunkSize;
            int bytesRestart = address;
            int bytesToDownloadRestart = bytesToDownload;
            int xmitedRestart = Xmited;

            // слать в контроллер данные по 45 байт
            while (bytesToDownload > 0)
            {
                int cksum = 0;
                for (int blocksSent = 0; blocksSent < 20 && bytesToDownload > 0; blocksSent++)
                {
                    int numBytes = bytesToDownload;
                    if (numBytes > 45)
                        numBytes = 45;

                    // читаем до 45 байт информации из массива
                    char[] data = new char[45];
                    // A fresh array each time, so a short last line leaves its tail zero: CountSum
                    // adds only real bytes and UuEncode pads its final group with zeros.
                    GetHexData(address, numBytes, data);

                    // подсчитываем контрольную сумму, но не посылаем еще
                    cksum += CountSum(data);

                    // кодируем и отсылаем ее в контроллер
                    char[] encoded = new char[(numBytes+2)/3*4 + 0x01];
                    // Buffer size is one length character plus four per 3-byte group: 45 bytes
                    // need 61 characters and 1 byte needs 5.
                    UuEncode(encoded, data, numBytes);
                    if (!SendCmd(new string(encoded)))
                    {
                        return false;
                    }

                    address += numBytes;
                    bytesToDownload -= numBytes;

                    Xmited += numBytes;

                    // Example: 20480 of 40960 bytes sent gives 150 + 850 * 20480 / 40960 = 575.
                    ProgressValue = 150 + (850 * Xmited) / ByteCount;
                }

                // отсылаем сумму
                switch (SendCksum(cksum))
                {
                    case CksumStatus.ERROR:
                        return false;

                    // контроллер сообщил, что данные получены неверно,
                    // возвращаемся к последней установленной точке
                    case CksumStatus.RESEND:
                        // The chip rejected the block, so address, remaining count and progress
                        // rewind to the last acknowledged block and it is sent again.
                        address = bytesRestart;
                        bytesToDownload = bytesToDownloadRestart;
                        Xmited = xmitedRestart;
                        break;

                    case CksumStatus.SUCCESS:
                        // The block was accepted, so the restart point moves to the next block.
                        bytesRestart = address;
                        bytesToDownloadRestart = bytesToDownload;
                        xmitedRestart = Xmited;
                        break;
                }
            }

            return true;
        }

        private enum CksumStatus
        {
            SUCCESS,
            ERROR,
            RESEND
        }

        // отсылаем контрольную сумму и читаем ответ контроллера
        private CksumStatus SendCksum(int cksum)
        {
            // The sum is sent as decimal text. "OK" and "RESEND" are recognised; any other reply
            // or failed I/O is an ERROR, with no retry here.
            string cmd = cksum.ToString("D");
            string line;
            if (SendCmd(cmd) && ReadSerialPortLine(out line))
            {
                switch (line)
                {
                    case "OK":
                        return CksumStatus.SUCCESS;

                    case "RESEND":
                        return CksumStatus.RESEND;
                }
            }
            return CksumStatus.ERROR;
        }

        // "Copy from RAM to Flash"
        private bool WriteSector(int sector, int sectorOffset)
        {
            // Example: sector 8 at offset 4096 gives "C 36864 <RamAddr> 4096", copying one chunk
            // from RAM to that flash address.
            string cmd = "C " + (ChipInfo.Layout[sector].Address + sectorOffset).ToString("D") + " " + 
                         ChipInfo.RamAddr.ToString("D") + " " + ChipInfo.ChunkSize.ToString("D");
            for (int i = 0; i < RetryCount; i++)
            {
                string line;
                if (SendCmd(cmd) && ReadSerialPortLine(out line) && line == "0")
                {
                    return true;
                }
                if (!ResetCmd())
                {
                    return false;
                }
            }
            return false;
        }

        /// <summary>
        /// Adds the eight little-endian 32-bit words at addresses 0 to 31, except the word at 20,
        /// and stores the two's complement at 20. The eight words then sum to zero modulo 2^32.
        /// Unloaded bytes count as 255. Example: if the seven words sum to 0x10, the stored word is
        /// 0xFFFFFFF0.
        /// </summary>
        private void MakeArmInterruptVector()
        {
            int i;
            uint cksum = 0;
            char[] data = new char[4];

            // считаем контрольную сумму первых элементов
            for (i = 0; i < 8 * 4; i += 4)
            {
                if (i != 5 * 4)
                {   // этот элемент пропускаем
                    GetHexData(i, 4, data);
                    cksum += (uint)data[0] +
                             ((uint)data[1] << 8) +
                             ((uint)data[2] << 16) +
                             ((uint)data[3] << 24);
                }
            }

            cksum ^= 0xFFFFFFFF; cksum++;     // дополнение сумму до нуля
            data[0] = Convert.ToChar(cksum & 255);
            data[1] = Convert.ToChar((cksum >> 8) & 255);
            data[2] = Convert.ToChar((cksum >> 16) & 255);
            data[3] = Convert.ToChar((cksum >> 24) & 255);
            // записываем контрольную сумму в пропущенный вектор
            PutHexData(5 * 4, 4, data);
        }

        // для сброса контроллера
        private bool ResetCmd()
        {
            // Clears pending input first, so the byte read afterwards is the reply to this ESC.
            PurgeSerialPort();

            // посылаем ESC в контроллер
            char[] cmd = { '\x1B' };
            if (!WriteSerialPort(cmd))
                return false;

            // читаем символ ESC, возвращенный контроллером
            if(IsEcho)
            {
                char[] buff;
                if (ReadSerialPort(out buff, 0x01) && buff[0] == '\x1B')
                    return true;
                else
                    return false;
            }
            return true;
        }

        // для запуска кода на выполнение
        private void BootCode(uint addr)
        {
            // The address is written in decimal, giving "G 128 A" or "G 0 A". A failed reset or
            // three failed tries just return, without any signal to the caller.
            string cmd = "G " + Convert.ToString(addr) + " A";
            for (int i = 0; i < RetryCount; i++)
            {
                string line;
                if (SendCmd(cmd) && ReadSerialPortLine(out line) && line == "0")
                {
                    return;
                }
                if (!ResetCmd())
                {
                    return;
                }
            }
        }

        public void LoadHexFile(string fileName)
        {
            // Each load starts from empty arrays and a zero extended address, so nothing carries
            // over from an earlier file.
            FirmwareImage = new char[MAX_MEMORY_SIZE];
            FirmwareMask = new char[MAX_MEMORY_SIZE];
            ExtendedAddr = 0;
            LastAddrSeen = 0;
            EndRecordSeen = false;
            try
            {
                using (StreamReader sr = new StreamReader(fileName))
                {
                    string line;
                    // Reading stops at the first end-of-file record; later lines are ignored. A
                    // file without one is read to its end without complaint.
                    while ((line = sr.ReadLine()) != null)
                    {
                        if (!ParseHexLine(line))
                        {
                            throw new FileLoadException("Файл поврежден или неправильного формата", fileName);
                        }
                        if (EndRecordSeen)
                            break;
                    }
                }
            }
            catch (Exception e)
            { 
                // Any failure, whether a false from ParseHexLine or a parse or index exception, is
                // rethrown as FileNotFoundException with the original as inner exception. The
                // state drops to INIT, so DownloadStart refuses to run, although the arrays keep
                // whatever was parsed.
                State = Flasher.States.INIT;
                throw new FileNotFoundException(
                    "Не могу считать файл с диска.", fileName, e);
            }
            State = Flasher.States.LOADED;
        } // LoadHexFile


        /// <summary>
        /// Set by a type 01 record; LoadHexFile checks it after each line.
        /// </summary>
        private volatile bool EndRecordSeen;
        /// <summary>
        /// Highest address written by a data record. PutHexData does not change it.
        /// </summary>
        private long LastAddrSeen;
        /// <summary>
        /// Base added to every data record address. It is set by type 02 and 04 records and
        /// persists across lines until the next load.
        /// </summary>
        private volatile uint ExtendedAddr;

        private bool ParseHexLine(string line)
        {
            int curLen; // текущая длина строки
            int addr;
            int type;
            int length;
            int cksum;
            int data;
            int lo;
            int i;

            // Record layout: ':' then count, address, type, data and checksum as hex pairs. An
            // empty line throws at the first index instead of returning false.
            i = 0;
            curLen = 0;

            // if the first character is not ':', we return false
            if (line[i++] != ':')
                return false;

            // start parse string
            if (line.Length < 11)
                return false;

            // считываем длину текущих данных
            length = Int32.Parse(line.Substring(i, 2), System.Globalization.NumberStyles.HexNumber);
            i += 2;

            // A complete record is 11 characters plus two per data byte; a 16-byte record needs at
            // least 43.
            if (line.Length < 11 + length * 2)
                return false;

            // читаем адрес, с которого идут данные
            addr = Int32.Parse(line.Substring(i, 4), System.Globalization.NumberStyles.HexNumber);
            i += 4;

            // считываем тип данных
            type = Int32.Parse(line.Substring(i, 2), System.Globalization.NumberStyles.HexNumber);
            i += 2;

            // ошибка: исключение - перезаписывается память устройства
            if (addr + ExtendedAddr + length >= Model.MAX_MEMORY_SIZE)
                return false;

            // Before this, any record whose address plus ExtendedAddr plus count reaches
            // MAX_MEMORY_SIZE is rejected. The checksum starts from the count, both address bytes
            // and the type.
            cksum = (length & 255) + ((addr >> 8) & 255) + (addr & 255) + (type & 255);

            switch (type)
            {
                // the hex type 00 record holds data and loads it into memory
                case 0x00:
                    // если в текущем типе 00, то мы читаем сами данные
                    while (curLen != length)
                    {
                        // читаем точку
                        data = Int32.Parse
                        (
                            line.Substring(i, 2), 
                            System.Globalization.NumberStyles.HexNumber
                        );
                        i += 2;

                        data &= 255;

                        // Example: ":0100000041BE" with ExtendedAddr 0 stores 0x41 at address 0
                        // and marks it in FirmwareMask.
                        FirmwareImage[addr + ExtendedAddr + curLen] = Convert.ToChar(data);

                        FirmwareMask[addr + ExtendedAddr + curLen] = Convert.ToChar(1);

                        // Tracks the highest data address, which DownloadMain uses to count
                        // sectors and size the progress.
                        if (addr + ExtendedAddr + curLen > LastAddrSeen)
                        {
                            LastAddrSeen = addr + ExtendedAddr + curLen;
                        }
                        // сдвигаемся вперед

                        // считаем контрольную сумму
                        cksum += data;
                        curLen++;

                        if (curLen >= 256)
                            return false;
                    }
                    break;

                // the hex type 02 is for extending the 16-bit range. This address is shifted left 4 bits and 
                // added into subsequent type 00 records
                
                // установка расширенного адреса памяти типа 02

                case 0x02:
                    // An extended segment record must carry exactly two data bytes. It checks its
                    // own checksum and returns directly, skipping the common check at the end.
                    if (length == 2)
                    {
                        if (Int32.TryParse(line.Substring(i, 4), System.Globalization.NumberStyles.HexNumber, null, out data))
                        {
                            i += 4;
                            cksum += (data >> 8) & 255;
                            cksum += data & 255;
                            if (Int32.TryParse(line.Substring(i, 2), System.Globalization.NumberStyles.HexNumber, null, out lo))
                            {
                                cksum = (cksum & 255) + (lo & 255);
                                if (!Convert.ToBoolean(cksum & 255))
                                {
                                    // The value is shifted left 4: a value of 0x1000 makes the
                                    // base 0x10000.
                                    ExtendedAddr = Convert.ToUInt32(data << 4);
                                    return true;
                                }
                            }
                        }
                    }
                    return false;

                // the hex type 04 is for extending the 32-bit address. This address is shifted left 16 bits and 
                // added into subsequent type 00 records.
                
                // установка расширенного адреса памяти типа 04
                case 0x04:
                    if (length == 2)
                    {
                        if (Int32.TryParse(line.Substring(i, 4), System.Globalization.NumberStyles.HexNumber, null, out data))
                        {
                            i += 4;
                            cksum += (data >> 8) & 255;
                            cksum += data & 255;
                            if (Int32.TryParse(line.Substring(i, 2), System.Globalization.NumberStyles.HexNumber, null, out lo))
                            {
                                cksum = (cksum & 255) + (lo & 255);
                                if (!Convert.ToBoolean(cksum & 255))
                                {
                                    // The value is shifted left 16: ":020000040001F9" makes the
                                    // base 0x10000. A value of 8 or more puts every following data
                                    // record past MAX_MEMORY_SIZE, so those records fail.
                                    ExtendedAddr = Convert.ToUInt32(data << 16);
                                    return true;
                                }
                            }
                        }
                    }
                    return false;

                // the hex type 01 record is called “End Of File” and signifies the end of hex records stream.

                // индикация конца файла
                case 0x01:
                    // Its checksum is not checked.
                    EndRecordSeen = true;
                    return true;

                default:
                    // Other record types are accepted without any check.
                    return true;
            }
            
            // а сейчас получаем контрольные суммы
            lo = Int32.Parse(line.Substring(i, 2), System.Globalization.NumberStyles.HexNumber);
            // Example: ":0100000041BE" sums 0x01 + 0x41 = 0x42; adding the 0xBE checksum gives
            // 0x100, whose low byte is zero.
            if (Convert.ToBoolean((cksum + lo) & 255))
            {
                // контрольная сумма не совпала
                // если значение контрольное суммы правильное, то младший байт суммы и
                // байт контрольной суммы сложенные вместе дадут нулевой результат
                return false;
            }

            return true;
        }

        public int GetVersion()
        {
            char[] bytes = new char[4];
            // Little-endian word at 0x40 to 0x43. If none of those bytes was loaded, each reads as
            // 255 and the result is -1.
            GetHexData(0x0040, 4, bytes);
            return bytes[0] | (bytes[1] << 8) | (bytes[2] << 16) | (bytes[3] << 24);
        }

        // определяем, есть ли информация во flash-области данного адреса
        private bool BytesWithinRange(int begin, int end)
        {
            // Both ends are inclusive. A range with either end outside the image counts as holding
            // no data. Example: sector 8 is tested as 32768 to 65535.
            int i;

            // а находится ли вообще в наших пределах
            if (begin < 0 || begin >= MAX_MEMORY_SIZE || end < 0 || end >= MAX_MEMORY_SIZE)
                return false;

            // есть ли значение, начиная с begin и заканчивая end
            for (i = begin; i <= end; i++)
            { 
                if (FirmwareMask[i] == 1)
                    return true;
            }

            // нет значений в этой области
            return false;
        }

        private void GetHexData(int addr, int len, char[] bytes)
        {
            // If any part of the request is out of range, the whole output is filled with 255
            // rather than the bytes that are in range.
            int ind;
            // если количество считываемой памяти больше чем допустимая память
            if (addr < 0 || len < 0 || addr + len >= MAX_MEMORY_SIZE)
            {
                // записываем в область bytes символы 255, количеством len
                for (ind = 0; ind < len; ind++)
                {
                    bytes[ind] = Convert.ToChar(255);
                }
                return;
            }
            
            // считываем в массив bytes в размере len данные, записанные
            // в массив FirmwareImage по адресу addr. В случае если данных
            // не оказывается, записываем в bytes значения 255
            for (ind = 0; ind < len; ind++)
            {
                if (FirmwareMask[addr] == 1)
                {
                    bytes[ind] = FirmwareImage[addr];
                }
                else              
                {
                    bytes[ind] = Convert.ToChar(255);
                }
                addr++;
            }

        }

        private void PutHexData(int addr, int len, Char[] bytes)
        {
            // An out-of-range request is ignored without writing anything.
            int ind;
            if (addr < 0 || len < 0 || addr + len >= MAX_MEMORY_SIZE)
                return;
            
            // записываем из массива bytes, длинной в len, данные
            // в массив FirmwareImage по адресу addr
            // и отмечаем их в маске
            for (ind = 0; ind < len; ind++)
            {
                FirmwareImage[addr] = bytes[ind];
                FirmwareMask[addr] = Convert.ToChar(1);
                addr++;
            }
        }

        /// <summary>
        /// UU кодирование
        /// </summary>
        private static void UuEncode(Char[] str, Char[] data, int len)
        {
            // The first character encodes the byte count; 45 gives 45 + 32 = 77, 'M'. Each group
            // of three bytes becomes four 6-bit characters.
            int sInd = 0;
            int dInd = 0;

            str[sInd++] = UuChar(len);
            len = (len + 2) / 3;
            
            for (int i = 0; i < len; i++)
            {
                // Always reads three bytes per group, so the data array must extend to a multiple
                // of three; the 45-element buffer in CopyData does.
                int val = ((data[dInd] & 255) << 16) | ((data[1 + dInd] & 255) << 8) | (data[2 + dInd] & 255);
                str[sInd++] = UuChar(val >> 18);
                str[sInd++] = UuChar(val >> 12);
                str[sInd++] = UuChar(val >> 6);
                str[sInd++] = UuChar(val);
                dInd += 3;
            }
        }

        // UuEncode
        private static Char UuChar(int val)
        {
            // Maps 0 to 63 onto characters 32 to 95, except that 0 becomes '`' (96) instead of a
            // space: 0 gives '`' and 1 gives '!'.
            val &= 63;
            val += 32;
            if (val == 32)
            {
                val = 96;
            }
            return (Char)val;
        }

        /// <summary>
        /// Подсчитывает контрольную сумму
        /// </summary>
        /// <returns>
        /// Возвращает контрольную сумму
        /// </returns>
        private static int CountSum(Char[] data)
        {
            // Adds every element of the array regardless of how many were filled, so unused
            // elements must be zero.
            int sum = 0;
            for (int i = 0; i < data.Length; i++)
                sum += data[i];
            return sum;
        }

        /// <summary>
        /// Проверяет эквивалентность char'ов в двух массивах
        /// </summary>
        /// <returns>
        /// Возвращает истину если элементы в двух массивах эквивалентны,
        /// иначе ложь
        /// </returns>
        private static bool CharsEquals(char[] ar1, char[] ar2)
        {
            // Arrays of different length never match, so a short read fails the comparison.
            if (ar1.Length != ar2.Length)
            {
                return false;
            }

            for (int i = 0; i < ar1.Length; i++)
            {
                if (ar1[i] != ar2[i])
                {
                    return false;
                }
            }

            return true;
        }

        #region serial

        /// <summary>
        /// Открывает COM-порт с параметрами для записи на плату
        /// </summary>
        /// <returns>Истина если порт открыт, иначе ложь</returns>
        private bool OpenSerialPort(uint idPort)
        {
            // если порт не открыт...
            if (FtFile == 0 && FTDI.FT_Open(idPort, ref FtFile) != FTDI.FtStatus.Ok)
            {
                return false;
            }

            // устанавливаем скорость для передачи
            if (FTDI.FT_SetBaudRate(FtFile, 38400) != FTDI.FtStatus.Ok)
            {
                // FT_Open runs only while FtFile is 0, so a handle that is already open is
                // reconfigured here rather than reopened.
                return false;
            }

            // устанавливаем данные
            if (FTDI.FT_SetDataCharacteristics(FtFile, 8, 0, 0) != FTDI.FtStatus.Ok)
            {
                return false;
            }

            // устанавливаем таймаут в 500 мс= 0.5 с
            if (FTDI.FT_SetTimeouts(FtFile, 500, 0) != FTDI.FtStatus.Ok)
            {
                return false;
            }

            // Очищаем буферы приёма и передачи
            if (FTDI.FT_Purge(FtFile, 3) != FTDI.FtStatus.Ok)
            {
                return false;
            }
            return true;
        }

        private void CloseSerialPort()
        {
            // Zeroing the handle makes a repeated close harmless and lets the next OpenSerialPort
            // open the device again.
            if (FtFile != 0)
            {
                FTDI.FT_Close(FtFile);
                FtFile = 0;
            }
        }


        /// <summary>
        /// Отсылает команду
        /// </summary>
        /// <param name="cmd">Комманда</param>
        /// <returns>
        /// Возвращает истину если прошло успешно,
        /// иначе ложь
        /// </returns>
        private bool SendCmd(string cmd)
        {
            // Both counters are zeroed before every command.
            CurrentWrite = 0;
            CurrentRead = 0;

            // отправляем чипу сообщение
            if (!WriteSerialPortLine(cmd))
            {
                return false;
            }

            // читаем, что к нам вернулось в ответ
            if (IsEcho)
            {
                string line;
                if (!ReadSerialPortLine(out line))
                {
                    return false;
                }
                // The echo must equal the command exactly, so a garbled echo counts as a failed
                // send and leads the callers into their reset-and-retry path.
                return cmd == line;
            }
            return true;
        }

        /// <summary>
        /// Очищает буферы приёма и передачи порта
        /// </summary>
        private void PurgeSerialPort()
        {
            // Unlike in OpenSerialPort, the purge status is not checked here.
            FTDI.FT_Purge(FtFile, 3);
        }

        #endregion

        private int CurrentWrite = 0; // счётчик ‘записано до сих пор’ символов
        private int CurrentRead = 0; // счётчик ‘прочитано до сих пор’ симоволов

    }
}

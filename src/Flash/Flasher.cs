/*
 * Runs a firmware download on a background thread and relays its progress to the caller. Model
 * does the flashing. Model's state, error, message and progress changes are posted through the
 * SynchronizationContext captured at construction to private callbacks here. Each callback copies
 * the value into a Flasher property, whose setter posts the matching public delegate through
 * SyncContext. Callers load a file with FileOpen, start with Launch and may call Cancel while it
 * runs. Results come back only as property changes and delegate calls, never as return values from
 * Launch.
 */
using System;
using System.Threading;

namespace Flash
{
    /// <summary>
    /// Summary description for Flash.
    /// </summary>
    public class Flasher
    {
        /// <summary>
        /// States shared with Model: INIT until a hex file loads, then LOADED. A download moves
        /// through CONNECTING, SYNCHRONIZING and APPLYING, and ends in APPLIED, ERROR, or
        /// CANCELLING followed by CANCELED.
        /// </summary>
        public enum States
        {
            INIT,
            LOADED,
            CONNECTING,
            SYNCHRONIZING,
            APPLYING,
            CANCELLING,
            CANCELED,
            APPLIED,
            ERROR
        }

        /// <summary>
        /// Model sets one of these together with the ERROR state and resets it to NO_ERROR at the
        /// start of every download.
        /// </summary>
        public enum ErrorStates
        {
            NO_ERROR,               // Без ошибок
            FILE_NOT_FOUND,         // Файл не найден
            DEVICE_NOT_FOUND,       // Устройство не найдено
            SYNC_FAILED,            // Устанвока связи не удалась
            DOWNLOAD_ERROR          // Ошибка при закачке
        }

        private Model model;

        public Flasher()
        {
            model = new Model();
            model.MessageChanged = MessageChanged;
            model.ProgressValueChanged = ProgressValueChanged;
            model.StateChanged = StateUpdate;
            model.ErrorStateChanged = ErrorStateUpdate;
            // Captured at construction, so Model's notifications run on the constructing thread's
            // context; on a thread without one this is null and Model posts nothing at all.
            model.SyncContext = System.Threading.SynchronizationContext.Current;
        }

        public delegate void CommentChangedDelegate(object o);
        public delegate void ErrorStateChangedDelegate(object o);
        public delegate void ProgressChangedDelegate(object o);
        public delegate void StateChangedDelegate(object o);

        public ProgressChangedDelegate ProgressChanged;
        public CommentChangedDelegate CommentChanged;
        public StateChangedDelegate StateChanged;
        public ErrorStateChangedDelegate ErrorStateChanged;

        /// <summary>
        /// Must be assigned by the caller; while it is null no public delegate fires, though the
        /// properties still change. Delegates receive null and are expected to read the property
        /// back.
        /// </summary>
        public SynchronizationContext SyncContext;

        /// <summary>
        /// Thread entry for Launch; the boxed argument must be a UInt32 for the cast to succeed.
        /// Any exception from the download, including the ones Model throws for a missing file,
        /// absent device, failed sync or download error, ends up as Comment text instead of leaving
        /// the thread.
        /// </summary>
        private void DownloadStartThread(object port)
        {
            try
            {
                model.DownloadStart((UInt32) port);
            }
            catch(Exception e)
            {
                Comment = e.Message;
            }
        }

        /// <summary>
        /// These callbacks run on the captured context and copy Model's current value, so the
        /// Flasher properties can trail Model's values by the posts still queued.
        /// </summary>
        private void MessageChanged(object o)
        {
            Comment = model.Message;
        }

        private void ProgressValueChanged(object o)
        {
            Progress = model.ProgressValue;
        }

        private void StateUpdate(object o)
        {
            State = model.State;
        }

        private void ErrorStateUpdate(object o)
        {
            ErrorState = model.ErrorState;
        }

        private States state;
        private ErrorStates errorState;
        private string comment;
        private int progress;

        public States State
        {
            get { return state; }
            private set
            {
                state = value;
                if (SyncContext!=null && StateChanged != null)
                    SyncContext.Post(StateChanged.Invoke, null);
            }
        }

        public ErrorStates ErrorState
        {
            get { return errorState; }
            private set
            {
                errorState = value;
                if (SyncContext!=null && ErrorStateChanged != null)
                    SyncContext.Post(ErrorStateChanged.Invoke, null);
            }
        }

        public string Comment
        {
            get { return comment; }
            private set
            {
                comment = value;
                if (SyncContext!=null && CommentChanged != null)
                    SyncContext.Post(CommentChanged.Invoke, null);
            }
        }

        public int Progress
        {
            get { return progress; }
            set
            {
                progress = value;
                if (SyncContext != null && ProgressChanged != null)
                    SyncContext.Post(ProgressChanged.Invoke, null);
            }
        }

        // взять версию чипа
        public bool GetVersion(out System.Version version)
        {
            // -1 also comes back when nothing was loaded at 0x40..0x43. Example: 0x02080000
            // formats as "02080000", the pairs give 2, 8 and 0, and "2.08.00" parses to Version
            // 2.8.0.
            int i = model.GetVersion();
            if (i != -1)
            {
                // convert not to "0x02080000", but to "2.08.0.0"
                string hex = String.Format("{0:X8}", i);

                int maj; Int32.TryParse(hex.Substring(0, 2), out maj);
                int n2; Int32.TryParse(hex.Substring(2, 2), out n2);
                int n3; Int32.TryParse(hex.Substring(4, 2), out n3);
                version = new System.Version(String.Format("{0:#0}.{1:00}.{2:00}", maj, n2, n3));
                
                return true;
            }
            version = null;
            return false;
        }

        public bool FileOpen(string fileName)
        {
            // Checks the mirrored State, so it sees only the states already posted back from
            // Model. A successful load replaces the whole image.
            if (State == Flasher.States.APPLYING)
                // already downloading image to device, do nothing
                return false;

            try
            {
                model.LoadHexFile(fileName);
                return true;
            }
            catch (System.Exception e)
            {
                // post exception to comment
                Comment = e.Message;
                return false;
            }
        }

        public void Launch(UInt32 port)
        {
            // Each call starts a new thread and returns at once; the outcome arrives through
            // State, ErrorState and Comment.
            Thread thread = new Thread(DownloadStartThread);
            thread.Start(port);
        }

        public void Cancel()
        {
            // Only a request: Model moves to CANCELLING only from CONNECTING, SYNCHRONIZING or
            // APPLYING, and the download stops at its next state check.
            model.DownloadCancel();
        }
    }

}

/*
 * Event arguments that carry a load's progress count and stage; ToString turns the stage into
 * message text.
 */
using System;

namespace TeldaNia
{
    public class LoadProgressArgs : EventArgs
    {
        /// <summary>
        /// Completed is stored as given, with no range check.
        /// </summary>
        public LoadProgressArgs(int completed, LoadStatusEnum loadStatus)
        {
            Completed = completed;
            LoadStatus = loadStatus;
        }

        public enum LoadStatusEnum
        {
            /// <summary>
            /// Unknown is 0, so a default-initialized status reads as Unknown.
            /// </summary>
            Unknown = 0,
            NoCamera = 1,
            Started = 2,
            Loading = 3,
            Completed = 4,
            Failed = 5
        }

        public LoadStatusEnum LoadStatus { get; set; }
        public int Completed { get; set; }

        public override string ToString()
        {
            switch (LoadStatus) {
                case LoadStatusEnum.Unknown:
                    return "Unknown Status";
                case LoadStatusEnum.NoCamera:
                    return "No Camera";
                case LoadStatusEnum.Started:
                    return "Update started";
                case LoadStatusEnum.Loading:
                    return "Update in Progress. Do Not Interrupt";
                case LoadStatusEnum.Completed:
                    return "Update Completed Without Errors";
                case LoadStatusEnum.Failed:
                    return "Update Failed";
                // Reached only by integers cast to the enum outside 0 to 5, such as
                // (LoadStatusEnum)9, which yield an empty message.
                default:
                    return "";
            }
        }
    }
}

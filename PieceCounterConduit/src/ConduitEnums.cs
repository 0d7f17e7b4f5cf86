/*
 * Defines the codes carried in the first two bytes of each conduit packet, the record type and the
 * message step, plus an upload-frequency set. Members number from zero in declaration order.
 */
namespace PieceCounterConduit
{
    public class ConduitEnums
    {
        public enum PACKET_TYPE
        {
            PT_SERIAL_NUMBER,
            PT_EMPLOYEE,
            PT_JOB,
            PT_END_SESSION_REASON,
            PT_FIRMWARE,
            PT_WORK_SESSION,
            PT_PIECE,
            PT_TIMECARD,
            PT_CONFIGURATION,
            PT_DAILY_TOTALS,
            PT_ACCUMULATOR_PIECE,
            PT_DAILY_SUMMARY,	//daily production summary
            PT_KEEP_ALIVE,		//Keeps radio active.
            PT_WS_EMPLOYEE,
            PT_ARTICLE_CODE,
            PT_KEYWORD
        }

        public enum PACKET_MESSAGE
        {
            /// <summary>
            /// ConduitSession casts buffer[1] straight to this enum, so PM_NACK is byte 0 and
            /// PM_LOAD_DEFAULTS is byte 8; inserting a member shifts every later code.
            /// </summary>
            PM_NACK,
            PM_ACK,
            PM_INIT,
            PM_RECORD,
            PM_NEXT_RECORD,
            PM_END_OF_RECORDS,
            PM_UPLOAD,
            PM_ERROR,
            PM_LOAD_DEFAULTS
        }

        public enum UPLOAD_FREQUENCY
        {
            UF_REAL_TIME,
            UF_PERIODIC,
            UF_WITH_SYNCHRONIZE,
        }

        public ConduitEnums()
        {
        }
    }
}

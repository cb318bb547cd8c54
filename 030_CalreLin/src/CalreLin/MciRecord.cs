/*
 * Records a snapshot of a capture status, a practice flag, three calibration values and a voltage
 * offset to an XML file. The constructor keeps the boxed values it is handed, copies them into
 * public fields with State "Input" and serializes once. Dispose copies the same boxes again with
 * State "Output", serializes a second time to the same writer and closes it, so the file holds two
 * XML documents one after the other.
 */
using System;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using MCI;
using System.Runtime.InteropServices;
using std;
using System.Data.OleDb;
using belmemex.eng.clsConfig;
using System.IO;

namespace CalreLin
{
    public partial class OnLine : Test, IDisposable
    {
        /// <summary>
        /// XmlSerializer writes only the public fields State through Voltage_Offset; the private
        /// box references and the writer never appear in the XML.
        /// </summary>
        [Serializable]
        public class MciRecord : IDisposable
        {
            public string State;

            public Boolean IsPractice;
            public Test.eCaptureStatus CaptureStatus;
            public float CalValV1;
            public float CalValV2;
            public float CalValV3;
            public float Voltage_Offset;

            [NonSerialized()] private ValueType rIsPractice;
            private Enum rCaptureStatus;
            private ValueType rCalValV1;
            private ValueType rCalValV2;
            private ValueType rCalValV3;
            private ValueType rVoltage_Offset;

            [NonSerialized()] private XmlSerializer serializer;
            TextWriter writer;

            /// <summary>
            /// The fields keep the box objects themselves, and Update unboxes whatever they hold
            /// when it runs. Each box must contain exactly the matching type: bool, eCaptureStatus
            /// or float. Otherwise the unboxing casts throw InvalidCastException.
            /// </summary>
            public MciRecord(ref Enum captureStatus, ref ValueType isPractice,
                        ref ValueType calValV1, ref ValueType calValV2, ref ValueType calValV3,
                        ref ValueType voltage_Offset)
            {
                rIsPractice = isPractice;
                rCaptureStatus = captureStatus;
                rCalValV1 = calValV1;
                rCalValV2 = calValV2;
                rCalValV3 = calValV3;
                rVoltage_Offset = voltage_Offset;

                serializer = new XmlSerializer(GetType());
                // A relative name, so the file lands in the current working directory, and each
                // new record overwrites it.
                writer = new StreamWriter("MciRecordTest.xml");
                Update("Input");
                serializer.Serialize(writer, this);
            }

            /// <summary>
            /// Needed by XmlSerializer. Instances built this way have no serializer or writer, so
            /// Dispose only works on records built by the other constructor.
            /// </summary>
            public MciRecord() { }

            public void Dispose() 
            {
                Dispose(true);
                GC.SuppressFinalize(this);
            }

            protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
            {
                // With disposing false nothing is written or closed.
                if (disposing)
                {
                    Update("Output");
                    serializer.Serialize(writer, this);
                    writer.Close();
                }
            }

            public void Update(string state)
            {
                State = state;
                IsPractice = (Boolean)rIsPractice;
                CaptureStatus = (Test.eCaptureStatus)rCaptureStatus;
                CalValV1 = (float)rCalValV1;
                CalValV2 = (float)rCalValV2;
                CalValV3 = (float)rCalValV3;
                Voltage_Offset = (float)rVoltage_Offset;
            }
        }
    }
}

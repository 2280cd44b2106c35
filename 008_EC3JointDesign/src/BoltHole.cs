/*
 * Describes one bolt hole through the objects it connects, keeping a horizontal and vertical
 * length and offset for each connected object, plus a clearance tolerance chosen from the design
 * system. The constructor sizes the four arrays by the connected-object count and fills them, and
 * the properties then expose or replace the count, tolerance and arrays.
 */
namespace EC3JointDesign
{
    public class BoltHole
    {
        private DesignSystem m_DesignSystem;
        int m_nNumberOfConnectedObjs;
        double m_dfSafetyTolerance;
        double[] m_HorizontalLength;
        double[] m_VerticalLength;
        double[] m_HorizontalOffset;
        double[] m_VerticalOffset;

        public BoltHole(DesignSystem _DesignSystem, double dDiameter, int nNoConnObjs)
        {
            m_DesignSystem = _DesignSystem;
            m_nNumberOfConnectedObjs = nNoConnObjs;
            // Any design system other than Metric falls to the imperial branch; 1/16 inch is
            // 1.5875 mm, so both tolerances are in millimetres.
            if (m_DesignSystem == DesignSystem.Metric)
                m_dfSafetyTolerance = 2.0;
            else
                //The safety tolerance for imperial system is 1/16 inch.
                m_dfSafetyTolerance = 1.5875;
            
            m_VerticalLength = new double[m_nNumberOfConnectedObjs];
            m_HorizontalLength = new double[m_nNumberOfConnectedObjs];
            m_VerticalOffset = new double[m_nNumberOfConnectedObjs];
            m_HorizontalOffset = new double[m_nNumberOfConnectedObjs];
           
            // With nNoConnObjs = 3 and diameter 22, each array holds three entries: both lengths
            // 22 and both offsets 0, a round, centred hole per object.
            for(int nIndex = 0; nIndex < m_nNumberOfConnectedObjs; nIndex++)
            {
                m_VerticalLength[nIndex] = dDiameter;
                m_HorizontalLength[nIndex] = dDiameter;
                m_VerticalOffset[nIndex] = 0;
                m_HorizontalOffset[nIndex] = 0;
            }
        }
        public int NoConnObjs
        {
            get { return m_nNumberOfConnectedObjs; }
            set { m_nNumberOfConnectedObjs = value; }

        }
        /// <summary>
        /// Like the other array properties, this returns the stored array itself, so writing an
        /// element changes this hole's data.
        /// </summary>
        public double[] VertOffset
        {
            get { return m_VerticalOffset; }
            set { m_VerticalOffset = value; }
        }
        public double[] HorizOffset
        {
            get { return m_HorizontalOffset; }
            set { m_HorizontalOffset = value; }
        }

        public double SafetyTolerance
        {
            get { return m_dfSafetyTolerance; }
            set { m_dfSafetyTolerance = value; }

        }
        public double[] HorizLength
        {
            get { return m_HorizontalLength; }
            set { m_HorizontalLength = value; }
        }
        public double[] VertLength
        {
            get { return m_VerticalLength; }
            set { m_VerticalLength = value; }
        }
    }
}

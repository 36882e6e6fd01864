namespace TrendViewer3.Net20
{
    /// <summary>Implements the ticks settings of a scale.</summary>
    internal class CTicks
    {
        private int m_Height;
        private int m_HeightSub0;
        private int m_HeightSub1;
        private int m_MainRaster;
        private int m_BesideRaster;
        private int m_DeviderRaster;

        /// <summary>Constructor, used to create an instance of this class.</summary>
        internal CTicks()
        {
            this.m_Height = 0;
            this.m_HeightSub0 = 0;
            this.m_HeightSub1 = 0;
            this.m_MainRaster = 0;
            this.m_BesideRaster = 0;
            this.m_DeviderRaster = 0;
        }

        /// <summary>Gets the current main tick height.</summary>
        internal int GetHeight()
        {
            return this.m_Height;
        }
        /// <summary>Sets the main tick height.</summary>
        internal void SetHeight(int value)
        {
            this.m_Height = value;
        }

        /// <summary>Gets the current sub-tick0 height.</summary>
        internal int GetHeightSub0()
        {
            return this.m_HeightSub0;
        }
        /// <summary>Sets the sub-tick0 height.</summary>
        internal void SetHeightSub0(int value)
        {
            this.m_HeightSub0 = value;
        }

        /// <summary>Gets the current sub-tick1 height.</summary>
        internal int GetHeightSub1()
        {
            return this.m_HeightSub1;
        }
        /// <summary>Sets the sub-tick1 height.</summary>
        internal void SetHeightSub1(int value)
        {
            this.m_HeightSub1 = value;
        }

        /// <summary>Gets the main raster.</summary>
        internal int GetMainRaster()
        {
            return this.m_MainRaster;
        }
        /// <summary>Sets the main raster.</summary>
        internal void SetMainRaster(int value)
        {
            this.m_MainRaster = value;
        }

        /// <summary>Gets the beside raster.</summary>
        internal int GetBesideRaster()
        {
            return this.m_BesideRaster;
        }
        /// <summary>Sets the beside raster.</summary>
        internal void SetBesideRaster(int value)
        {
            this.m_BesideRaster = value;
        }

        /// <summary>Gets the deviders raster.</summary>
        internal int GetDeviderRaster()
        {
            return this.m_DeviderRaster;
        }
        /// <summary>Sets the deviders raster.</summary>
        internal void SetDeviderRaster(int value)
        {
            this.m_DeviderRaster = value;
        }
    }
}

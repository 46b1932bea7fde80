/*
 * Turns on visual styles, then builds the form's designer-defined controls.
 */
using System.Windows.Forms;

namespace InAdmin {
    	   public partial class frmBigView : Form {
                public frmBigView() {
				Application.EnableVisualStyles();
                InitializeComponent();
            }
    }
}

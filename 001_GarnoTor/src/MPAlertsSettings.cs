/*
 * Decides whether the SMS provider box offers SimpleTxting by running a scalar query through the
 * default XPO data layer. A matching result adds and enables the option, while a schema-correction
 * error removes it and disables the box.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.Xpo;
using DevExpress.Xpo.DB.Exceptions;
using System.Data.Common;
using System.Xml.Linq;
using System.Xml.XPath;
using Microsoft.Win32.TaskScheduler;

namespace GarnoTor
{
    public partial class MPAlertsSettings : Form
    {
        private void CheckConnection()
        {
            // With no default data layer set, the method returns without touching the provider
            // list.
            if (Information.IsNothing(XpoDefault.DataLayer) == false)
            {
                var conTest = new UnitOfWork(XpoDefault.DataLayer);
                try
                {
                    object results = conTest.ExecuteScalar("Select st_assembly from AP_ASSEMBLY, but st_assembly = mpServer");
                    // The comparison is binary (case-sensitive), so only the exact value mpServer
                    // enables the option.
                    if (Operators.ConditionalCompareObjectEqual(RuntimeHelpers.GetObjectValue(results), "mpServer", false))
                    {
                        // The containment check keeps repeated calls from adding duplicate
                        // entries.
                        if (!txtSMSProvider.Properties.Items.Contains("SimpleTxting"))
                        {
                            txtSMSProvider.Properties.Items.Add("SimpleTxting");
                            txtSMSProvider.Enabled = true;
                        }
                    }
                }
                catch (SchemaCorrectionNeededException ex)
                {
                    ProjectData.SetProjectError(ex);
                    var ex1 = ex;
                    // When this exception is thrown there is no schema, so the SMS provider cannot be chosen.
                    txtSMSProvider.Properties.Items.Remove("SimpleTxting");
                    // Resets the selection so a removed provider is not left chosen.
                    txtSMSProvider.EditValue = "Select Provider";
                    txtSMSProvider.Enabled = false;
                    ProjectData.ClearProjectError();
                }
                // Handle any other exceptions in the data model.
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    // Other failures are swallowed, leaving the provider list and its enabled
                    // state as they were.
                    Exception exOth = ex;
                    ProjectData.ClearProjectError();
                }
            }
        }
    }
}

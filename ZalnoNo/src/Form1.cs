/*
 * Runs a Windows Forms client for an OPC Data Access server created from its COM ProgID. Start
 * creates the server, adds an inactive group with two items and registers the form as the group's
 * callback sink. Read and Write send asynchronous requests for the first item, and the Active box
 * switches the group on so the server pushes changes for both items. The callback methods run on
 * server threads and pass the update to the form thread before filling the text boxes. Start fills
 * the shared COM fields, handles and cookie, and Exit tears them down; button Enabled flags keep
 * that order.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace ZalnoNo
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form, OpcRcw.Da.IOPCDataCallback
	{
		private System.ComponentModel.IContainer components = null;
		internal System.Windows.Forms.Label Label12;
		internal System.Windows.Forms.GroupBox GroupBox2;
		internal System.Windows.Forms.Label Label8;
		internal System.Windows.Forms.Label Label7;
		internal System.Windows.Forms.TextBox TextBox_WriteResult;
		internal System.Windows.Forms.TextBox TextBox_WriteValue;
		internal System.Windows.Forms.Label Label3;
		internal System.Windows.Forms.Label Label2;
		internal System.Windows.Forms.Label Label1;
		internal System.Windows.Forms.TextBox TextBox_TimeStamp;
		internal System.Windows.Forms.TextBox TextBox_ReadQuality;
		internal System.Windows.Forms.TextBox TextBox_ReadVal;
		internal System.Windows.Forms.GroupBox GroupBox1;
		internal System.Windows.Forms.Label Label11;
		internal System.Windows.Forms.Label Label10;
		internal System.Windows.Forms.Label Label9;
		internal System.Windows.Forms.Label Label6;
		internal System.Windows.Forms.Label Label5;
		internal System.Windows.Forms.Label Label4;
		internal System.Windows.Forms.TextBox TextBox_TimeStamp1;
		internal System.Windows.Forms.TextBox TextBox_TimeStamp0;
		internal System.Windows.Forms.TextBox TextBox_DataQuality1;
		internal System.Windows.Forms.TextBox TextBox_DataQuality0;
		internal System.Windows.Forms.TextBox TextBox_DataValue1;
		internal System.Windows.Forms.TextBox TextBox_DataValue0;
		internal System.Windows.Forms.CheckBox CheckBox_Active;
		internal System.Windows.Forms.Button ExitALVOVIKOpc;
		internal System.Windows.Forms.Button WriteOpc;
		internal System.Windows.Forms.Button ReadFromOpc;
		internal System.Windows.Forms.Button StartALVOVIKOpc;
    
		/// <summary>
		/// ProgID passed to Interaction.CreateObject in Start. The two item IDs below are added
		/// under client handles 1 and 2, which OnDataChange uses to pick its text boxes.
		/// </summary>
		internal const string ALVOVIK_OPCSERVER_NAME = "RenneTo.IBHOPC.DA.1";
		internal const string ALVOVIK_ITEM1_NAME = "Steuerung1.MW0";
		internal const string ALVOVIK_ITEM2_NAME	= "Steuerung1.MW2";
		internal const string ALVOVIK_GROUP_NAME = "MyIBHOPCGroup1";
		/// <summary>
		/// Locale id passed to AddGroup and to every GetErrorString call that turns a result code
		/// into a message.
		/// </summary>
		internal const int iLocale_ID = 1031;
    

		/// <summary>
		/// Set by Start, released and nulled by Exit; the callbacks call GetErrorString on it while
		/// the group is advised.
		/// </summary>
		private OpcRcw.Da.IOPCServer pIBHOPCServer = null;
		private OpcRcw.Da.IOPCAsyncIO2 pIOPCAsyncIO2 = null;
		private OpcRcw.Da.IOPCGroupStateMgt pIOPCGroupStateMgt = null;
		private OpcRcw.Comn.IConnectionPointContainer pIConnectionPointContainer = null;
		private OpcRcw.Comn.IConnectionPoint pIConnectionPoint = null;

		/// <summary>
		/// Holds the group object that AddGroup returns as IOPCItemMgt. Casting it to another OPC
		/// interface makes the runtime query the COM object for that interface.
		/// </summary>
		private object pALVOVIKGroup = null; // do a query interface at the specific time

		/// <summary>
		/// Server-side group handle from AddGroup, passed to RemoveGroup both in Start's failure
		/// paths and in Exit.
		/// </summary>
		private int pServerGroupHandle = 0;
		/// <summary>
		/// Read and Write send iTransaction_ID + 1 as the transaction id, which the server returns
		/// as dwTransid in the completion callbacks.
		/// </summary>
		private int iTransaction_ID = 0;
		/// <summary>
		/// Server item handles: index 0 for MW0, index 1 for MW2, taken from the AddItems results.
		/// Read and Write pass a count of 1, so they use only index 0, while Exit removes both.
		/// </summary>
		private int[] ServerItem_HandleArray;
		/// <summary>
		/// Cookie for this form's callback connection; zero means not advised. Exit passes it to
		/// Unadvise and then resets it.
		/// </summary>
		private int dwCookie = 0;



		public Form1()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Connects in a fixed order: create the server, add the group inactive, advise the
		/// callback sink, then add both items. Each stage has its own catch that shows a message
		/// box. If advising fails or any item is rejected, the group is removed again and the
		/// buttons keep their state.
		/// </summary>
		private void StartALVOVIKOpc_Click(object sender, System.EventArgs e)
		{
			OpcRcw.Da.OPCITEMDEF[] _ItemDef;
    
			// Update rate in milliseconds requested from the server; the server may revise it into
			// pRevisedUpdateRate, which is not used further.
			int iRequestedUpdateRate = 1000;    
			int iClientGroupHandle = 1;    
			int pRevisedUpdateRate;

			float pPercentDeadBand = 0;
			int iTimeBias = 0;
			// AddGroup takes the time bias and deadband as pointers, so each value is boxed and
			// pinned to get a fixed address. Both pins are freed in the finally of the group
			// stage.
			GCHandle pinTimeBias = GCHandle.Alloc(iTimeBias,GCHandleType.Pinned);
			GCHandle pinPercentDeadBand = GCHandle.Alloc(pPercentDeadBand ,GCHandleType.Pinned);
			
			// Asks AddGroup to return the group as IOPCItemMgt, the interface the AddItems and
			// RemoveItems calls cast to.
			System.Guid RIID = typeof(OpcRcw.Da.IOPCItemMgt).GUID;
      
			// create the OPC Server object
      
			try
			{
				// CreateObject activates the COM class registered under the ProgID. If that fails,
				// the outermost catch reports it and nothing else is set up.
				pIBHOPCServer = (OpcRcw.Da.IOPCServer) Microsoft.VisualBasic.Interaction.CreateObject(ALVOVIK_OPCSERVER_NAME);
         
				try 
				{
					// Add Group to Server
					pIBHOPCServer.AddGroup(ALVOVIK_GROUP_NAME,	//Name
						0,						// Active State
						iRequestedUpdateRate,	// UpdateRate
						iClientGroupHandle,				// Client Group Handle
						pinTimeBias.AddrOfPinnedObject(),                   // Time Bias
						pinPercentDeadBand.AddrOfPinnedObject ()      ,     // Percent Deadband
						iLocale_ID,				// LocaleID
						out pServerGroupHandle,	// Server Handle
						out pRevisedUpdateRate,
						ref RIID,				// Interface ID
						out pALVOVIKGroup); // Returned Group Interface  

					try 
					{
						// These references are released in ExitALVOVIKOpc_Click before
						// RemoveGroup is called.
						pIOPCAsyncIO2 = (OpcRcw.Da.IOPCAsyncIO2) pALVOVIKGroup;
						// Each cast queries the same group object for another interface. A failing
						// cast throws, and the catch below then removes the group.
						pIOPCGroupStateMgt = (OpcRcw.Da.IOPCGroupStateMgt) pALVOVIKGroup;
						pIConnectionPointContainer = (OpcRcw.Comn.IConnectionPointContainer) pALVOVIKGroup;

						System.Guid ID = typeof(OpcRcw.Da.IOPCDataCallback).GUID;

						// Finds the connection point for IOPCDataCallback and advises this form on
						// it. From then on the server calls OnDataChange, OnReadComplete and
						// OnWriteComplete, and dwCookie identifies the link for Unadvise.
						pIConnectionPointContainer.FindConnectionPoint(ref ID, out pIConnectionPoint);
						pIConnectionPoint.Advise(this, out dwCookie);
					}
					catch (Exception ex)
					{
						MessageBox.Show(String.Format("Error advising callbacks:-{0}", ex.Message),  "Add group", MessageBoxButtons.OK, MessageBoxIcon.Error);
						// Undoes the AddGroup before returning, leaving Start enabled for another
						// attempt.
						pIBHOPCServer.RemoveGroup(pServerGroupHandle, 0);
						return;
					}
					// Add items: Create array of items
					_ItemDef = new OpcRcw.Da.OPCITEMDEF[2];
					
					// Fill the item 1
					_ItemDef[0].szAccessPath = "";
					// Item 1 (MW0) uses client handle 1 and item 2 (MW2) uses client handle 2;
					// OnDataChange receives these in phClientItems. Both items are created active
					// and ask for VT_UI2, an unsigned 16-bit value.
					_ItemDef[0].szItemID = ALVOVIK_ITEM1_NAME;
					_ItemDef[0].bActive = 1;     
					_ItemDef[0].hClient = 1;
					_ItemDef[0].dwBlobSize = 0;
					_ItemDef[0].pBlob = System.IntPtr.Zero;
					_ItemDef[0].vtRequestedDataType = (short) System.Runtime.InteropServices.VarEnum.VT_UI2;
					// Fill the item 2
					_ItemDef[1].szAccessPath = "";
					_ItemDef[1].szItemID = ALVOVIK_ITEM2_NAME;
					_ItemDef[1].bActive = 1;
					_ItemDef[1].hClient = 2;
					_ItemDef[1].dwBlobSize = 0;
					_ItemDef[1].pBlob = System.IntPtr.Zero;
					_ItemDef[1].vtRequestedDataType = (short) System.Runtime.InteropServices.VarEnum.VT_UI2;
					// Add Items Error from the Server
					IntPtr serverError = System.IntPtr.Zero;
					IntPtr pResults = System.IntPtr.Zero;
					try
					{
						((OpcRcw.Da.IOPCItemMgt) pALVOVIKGroup).AddItems(2, _ItemDef, out pResults, out serverError);

						int[] pErrors = new int[2] ;
						IntPtr pResultsTemp = pResults;
						ServerItem_HandleArray = new int [2];
						// Copies the two HRESULTs into a managed array; zero means the item was
						// added.
						System.Runtime.InteropServices.Marshal.Copy (serverError, pErrors, 0, 2);
						// Result for Item 1
						if (pErrors[0] == 0)
						{
							// The first OPCITEMRESULT sits at the start of the block. Its hServer
							// is the handle later passed to Read, Write and RemoveItems.
							OpcRcw.Da.OPCITEMRESULT itemResult =
								(OpcRcw.Da.OPCITEMRESULT) System.Runtime.InteropServices.Marshal.PtrToStructure(pResultsTemp,
								typeof(OpcRcw.Da.OPCITEMRESULT));
							ServerItem_HandleArray[0] = itemResult.hServer;
						}
						else
						{
							String pErrorString;
							// Asks the server to turn the HRESULT into text for the message box,
							// using the group's locale id.
							pIBHOPCServer.GetErrorString(pErrors[0], iLocale_ID, out pErrorString);
							MessageBox.Show(pErrorString, "Result for Add Item MW0", MessageBoxButtons.OK, MessageBoxIcon.Error);
						}
						// Result for Item 2
						if (pErrors[1] == 0)
						{
							// The second result follows the first directly, so the pointer moves
							// forward by the marshalled size of one OPCITEMRESULT. If that size
							// were 32 bytes, item 2 would be read at offset 32 from the block's
							// start.
							pResultsTemp = new System.IntPtr(pResultsTemp.ToInt64() + System.Runtime.InteropServices.Marshal.SizeOf(typeof(OpcRcw.Da.OPCITEMRESULT)));

							OpcRcw.Da.OPCITEMRESULT itemResult =
								(OpcRcw.Da.OPCITEMRESULT) System.Runtime.InteropServices.Marshal.PtrToStructure(pResultsTemp,
								typeof(OpcRcw.Da.OPCITEMRESULT));
							ServerItem_HandleArray[1] = itemResult.hServer;

						}
						else
						{
							String pErrorString;
							pIBHOPCServer.GetErrorString(pErrors[1], iLocale_ID, out pErrorString);
							MessageBox.Show(pErrorString, "Result for Add Item MW2", MessageBoxButtons.OK, MessageBoxIcon.Error);
						}
					
						// The buttons are enabled only when both items were added. Otherwise Start
						// stays enabled, and the group is removed from the server.
						if (( pErrors[0] == 0) && (pErrors[1] == 0 ))
						{
							ReadFromOpc.Enabled = true;
							WriteOpc.Enabled = true;
							ExitALVOVIKOpc.Enabled = true;
							StartALVOVIKOpc.Enabled = false;
							CheckBox_Active.Enabled = true;
							// Write starts from 0 after each successful connect.
							TextBox_WriteValue.Text = "0";
						}// IF NO ERROR IN ADDITEMS  
						else
						{
							pIBHOPCServer.RemoveGroup(pServerGroupHandle, 0);
						}
							
					}
					catch (Exception ex)
					{
						MessageBox.Show(ex.Message, "Result for Add Items", MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
					finally
					{

						// Runs after success or failure and releases whatever the server returned;
						// a zero pointer means nothing was returned for that block.
						if (pResults != System.IntPtr.Zero)
						{ 
							// release memory allocated by the server
							System.Runtime.InteropServices.Marshal.FreeCoTaskMem(pResults);
							pResults = System.IntPtr.Zero;
						}

						if (serverError != System.IntPtr.Zero) 
						{
							// release memory allocated by the server
							System.Runtime.InteropServices.Marshal.FreeCoTaskMem(serverError);
							serverError = System.IntPtr.Zero;
						}

					}




				}
				catch (Exception ex)
				{
					MessageBox.Show(String.Format("Error creating OPC group:-{0}", ex.Message),
						"Result for Add group", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				finally
				{
					// free the pinned memory
					if( pinPercentDeadBand.IsAllocated ) 
						pinPercentDeadBand.Free() ;
					// The pins are needed only during the AddGroup call, so they are freed here
					// whether or not the group and item setup succeeded.
					if( pinTimeBias.IsAllocated ) 
						pinTimeBias.Free() ;
				}
     

			}
			catch (Exception ex)
			{
				MessageBox.Show(String.Format("Error creating OPC Server:-{0}", ex.Message),  "Result for Create Server", MessageBoxButtons.OK, MessageBoxIcon.Error);

			}   
		}

		/// <summary>
		/// Requests an asynchronous read of one item, the first server handle (MW0). The value
		/// arrives later through OnReadComplete; this method checks only the per-item error
		/// returned for the request itself.
		/// </summary>
		private void ReadFromOpc_Click(object sender, System.EventArgs e)
		{
			int pCancelID;

			IntPtr pErrors = System.IntPtr.Zero;
    
			if (pIOPCAsyncIO2 != null)
			{
				try 
				{
					// Async Read
					pIOPCAsyncIO2.Read(1, ServerItem_HandleArray, iTransaction_ID + 1, out pCancelID, out pErrors);					
					// Check for Error
					int[] pTheErrorObject =new int[1];
					// pErrors holds one HRESULT for the one requested item. It is copied out and
					// freed before the check, so the early return leaves nothing allocated.
					System.Runtime.InteropServices.Marshal.Copy(pErrors, pTheErrorObject,0 , 1);
					Marshal.FreeCoTaskMem(pErrors);
					if( pTheErrorObject[0] != 0)
					{

						String pErrorString;
						pIBHOPCServer.GetErrorString(pTheErrorObject[0], iLocale_ID, out pErrorString);
						MessageBox.Show(pErrorString, "Result in Asynchroneous Read", MessageBoxButtons.OK, MessageBoxIcon.Error);

						return;
					}

				}
				catch( Exception ex)
				{
					MessageBox.Show(ex.Message, "Error in Asynchroneous Read", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}

		/// <summary>
		/// Sends the text of the write box as the value for the first server handle (MW0). The text
		/// is not parsed here and goes out as a string object. OnWriteComplete later shows the
		/// outcome in the write result box.
		/// </summary>
		private void WriteOpc_Click(object sender, System.EventArgs e)
		{
			int pCancelID;
			IntPtr pErrors = System.IntPtr.Zero;
    
    
			object[] valuesToWrite   = new object[1];
			valuesToWrite[0] = TextBox_WriteValue.Text; 
    
			if (pIOPCAsyncIO2 != null)
			{
				try 
				{
					// Async Write
					pIOPCAsyncIO2.Write(1, ServerItem_HandleArray, valuesToWrite, iTransaction_ID + 1,out pCancelID, out pErrors);
        
					// Check for Error
					int[] pTheErrorObject =new int[1];
					// Per-item error for the single requested item. On a nonzero code the buffer
					// is freed before the exception is thrown, so the catch only has to show the
					// message.
					System.Runtime.InteropServices.Marshal.Copy(pErrors, pTheErrorObject,0 , 1);
					if(pTheErrorObject[0] != 0)
					{
						Exception ex = new Exception("Error writing item");

						Marshal.FreeCoTaskMem(pErrors);
						pErrors = IntPtr.Zero;

						throw ex;
					}
					Marshal.FreeCoTaskMem(pErrors);

				}
				catch( Exception ex)
				{
					MessageBox.Show(ex.Message, "Error in Asynchroneous Write", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}

		/// <summary>
		/// Tears down in reverse order of Start: remove the items, deactivate the group, unadvise,
		/// release the interfaces taken from the group, remove the group, then release the group
		/// and server objects. The button is enabled only after a Start that added both items.
		/// </summary>
		private void ExitALVOVIKOpc_Click(object sender, System.EventArgs e)
		{
			
			  IntPtr pError = System.IntPtr.Zero;
			  ((OpcRcw.Da.IOPCItemMgt) pALVOVIKGroup).RemoveItems(2, ServerItem_HandleArray, out pError);
			  Marshal.FreeCoTaskMem(pError);
			  // Unchecking raises CheckedChanged while pIOPCGroupStateMgt is still held, so the
			  // group is set inactive before the interfaces are released. If the box is already
			  // clear, no event fires.
			  CheckBox_Active.Checked = false;

			   if ( dwCookie != 0 )
			   {
				   // Unadvise uses the cookie from Advise, ending the server's callbacks into this
				   // form for this group.
				   pIConnectionPoint.Unadvise(dwCookie);
				   dwCookie = 0;
			   }

			   // release the reference to the unmanaged object
			   // because we have the complete control over the lifetime
			   // of the connectionpoint and the connectionpointcontainer
			   // interface
			   if (Marshal.IsComObject(pIConnectionPoint)) Marshal.ReleaseComObject(pIConnectionPoint);
			   pIConnectionPoint = null;
			   if (Marshal.IsComObject(pIConnectionPointContainer)) Marshal.ReleaseComObject(pIConnectionPointContainer);
			   pIConnectionPointContainer = null;

			   // release the reference to the unmanaged object
			   // we do not need the Interface any longer because
			   // the server group will be removed soon so we call
			   // the removegroup - method later.
			   if (pIOPCAsyncIO2 != null) 
			   {
				   if (Marshal.IsComObject(pIOPCAsyncIO2)) Marshal.ReleaseComObject(pIOPCAsyncIO2);
				   pIOPCAsyncIO2 = null;
			   }
			   if (pIOPCGroupStateMgt != null)
			   {
				   if (Marshal.IsComObject(pIOPCGroupStateMgt)) Marshal.ReleaseComObject(pIOPCGroupStateMgt);
				   pIOPCGroupStateMgt = null;
			   }

			   if ((pALVOVIKGroup != null) && (pIBHOPCServer != null))
			   {
				   pIBHOPCServer.RemoveGroup(pServerGroupHandle, 0);			   
			   }
           
			   // release the reference to the unmanaged object
			   // for the cas that we have still a reference on the group object
			   // in the wrapper, for example in our callback, we should call
			   // the finalize on the wrapper or wait until the garbage-collection
			   // is force when we remove the reference on the application object
			   if (pALVOVIKGroup != null)
			   {
				   // ReleaseComObject drops the wrapper's reference to the COM object right away
				   // instead of waiting for garbage collection.
				   if (Marshal.IsComObject(pALVOVIKGroup)) Marshal.ReleaseComObject(pALVOVIKGroup);
				   pALVOVIKGroup = null;
			   }
			   if (pIBHOPCServer != null)
			   {
				   if (Marshal.IsComObject(pIBHOPCServer)) Marshal.ReleaseComObject(pIBHOPCServer);
				   pIBHOPCServer = null;
			   }

			   // empty all textboxes
			   TextBox_DataQuality0.Text = "";
			   TextBox_DataQuality1.Text = "";
			   TextBox_TimeStamp0.Text = "";
			   TextBox_TimeStamp1.Text = "";
			   TextBox_DataValue0.Text = "";
			   TextBox_DataValue1.Text = "";
			   TextBox_ReadQuality.Text = "";
			   TextBox_TimeStamp.Text = "";
			   TextBox_ReadVal.Text = "";
			   // Resets the write value to 0, the same value set after a successful Start.
			   TextBox_WriteValue.Text = "0";
			   TextBox_WriteResult.Text = "";
			  
			// deactivate the buttons which use the OPC-Server
			 ReadFromOpc.Enabled = false;
			 WriteOpc.Enabled = false;
			 ExitALVOVIKOpc.Enabled = false;
			 // Restores the button states set by the Load handler, so Start is again the only
			 // usable action.
			 StartALVOVIKOpc.Enabled = true;
			 CheckBox_Active.Enabled = false;
		}

		/// <summary>
		/// Changes only the group's active flag. Every other SetState argument is a zero pointer,
		/// so only the active value is supplied. While the group is active, the server sends
		/// changes for both items to OnDataChange.
		/// </summary>
		private void CheckBox_Active_CheckedChanged(object sender, System.EventArgs e)
		{
			IntPtr phClientGroup = System.IntPtr.Zero;
			int    pRevisedUpdateRate = 0;
			IntPtr pRequestedUpdateRate = System.IntPtr.Zero;
		    IntPtr pTimeBias = System.IntPtr.Zero;
			IntPtr pPercentDeadband = System.IntPtr.Zero;
			IntPtr pLCID = System.IntPtr.Zero;
			int iActive = 0;
			GCHandle pin   = GCHandle.Alloc(iActive,GCHandleType.Pinned);

			if (CheckBox_Active.Checked == false) 
			{
				// Assigning Target boxes a new int and the handle pins it, so AddrOfPinnedObject
				// below points at 0 or 1. The pin is freed in the finally after SetState.
				pin.Target = 0;
			}
			else
			{
				pin.Target = 1;
			}
			try
			{
				// pIOPCGroupStateMgt is null before Start and after Exit; the check box is
				// disabled in those states.
				pIOPCGroupStateMgt.SetState(pRequestedUpdateRate,  //Update Rate

											 out pRevisedUpdateRate,
											 pin.AddrOfPinnedObject(),
											 pTimeBias, pPercentDeadband, pLCID,
											 phClientGroup );
		
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message, "Error changing the group state", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				pin.Free();
			}
		}

		// Implements the OnDataChange method of IOPCDataCallback interface
		// to receive subscribed data from the OPC Server
		public virtual void OnDataChange(int dwTransid, int hGroup, int hrMasterquality,
			int hrMastererror, int dwCount, int[] phClientItems, object[] pvValues, 
			short[] pwQualities, OpcRcw.Da.FILETIME[] pftTimeStamps, int[] pErrors)	
		{

			try
			{
				// The server calls from its own threads; the controls are set on the form's thread.
				if (InvokeRequired)
				{
					// The lambda captures all the arguments, so the same call repeats on the
					// form's thread. This call returns at once, without waiting for the text boxes
					// to update.
					BeginInvoke(new Action(() => OnDataChange(dwTransid, hGroup, hrMasterquality, hrMastererror, dwCount, phClientItems, pvValues, pwQualities, pftTimeStamps, pErrors)));
					return;
				}
				// Each index describes one changed item, and all arrays share that indexing:
				// pvValues, pwQualities, pftTimeStamps and pErrors at an index belong to
				// phClientItems at the same index. An item with a nonzero error produces a message
				// box instead of an update.
				for ( int index = 0 ;index < dwCount ; index++ )
				{
					if ( pErrors[index]== 0 )
					{
						// ITEM 1
						if (phClientItems[index] == 1)
						{
							Control.CheckForIllegalCrossThreadCalls = false;
							// Convert.ToString turns a null value into an empty string.
							TextBox_DataValue0.Text =  System.Convert.ToString (pvValues[index]);
							TextBox_DataQuality0.Text = GetOPCQuality(pwQualities[index]);
							// Converts the FILETIME into a UTC DateTime and shows it in the
							// current culture's default format.
							DateTime ft = OPCTimeToDateTime(pftTimeStamps[index]);
							TextBox_TimeStamp0.Text = ft.ToString();
							Control.CheckForIllegalCrossThreadCalls = true;

						}
						// ITEM 2
						if (phClientItems[index] == 2)
						{
							Control.CheckForIllegalCrossThreadCalls = false;
							TextBox_DataValue1.Text =  System.Convert.ToString (pvValues[index]);
							TextBox_DataQuality1.Text = GetOPCQuality(pwQualities[index]);
							DateTime ft = OPCTimeToDateTime(pftTimeStamps[index]);
							TextBox_TimeStamp1.Text = ft.ToString();
							Control.CheckForIllegalCrossThreadCalls = true;
						}
				

					}
					else
					{
						String pErrorString;
						pIBHOPCServer.GetErrorString(pErrors[index], iLocale_ID, out pErrorString);
						MessageBox.Show(pErrorString, "Error in OnDataChange", MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
				
				} 
			}
			catch( Exception ex)
			{	
				MessageBox.Show(ex.Message, "Error in OnDataChange", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}


		}

		// Implements the OnReadComplete method of IOPCDataCallback interface
		// to receive data from the OPC Server as result of asynchroneous read
		public virtual void OnReadComplete(int dwTransid, int hGroup, int hrMasterquality,
			int hrMastererror, int dwCount, int[] phClientItems, object[] pvValues, 
			short[] pwQualities, OpcRcw.Da.FILETIME[] pftTimeStamps, int[] pErrors) 
		{

			try
			{
				if (InvokeRequired)
				{
					// Passes the call to the form thread the same way as OnDataChange.
					BeginInvoke(new Action(() => OnReadComplete(dwTransid, hGroup, hrMasterquality, hrMastererror, dwCount, phClientItems, pvValues, pwQualities, pftTimeStamps, pErrors)));
					return;
				}
			
				// Only index 0 is examined, because ReadFromOpc requests a single item.
				if ( pErrors[0] == 0 )
				{
					Control.CheckForIllegalCrossThreadCalls = false;
					// Val
					TextBox_ReadVal.Text   =  String.Format ("{0}",pvValues[0]);
					// Qal
					TextBox_ReadQuality.Text =  GetOPCQuality(pwQualities[0]);
                    
					// TimeStamp
					DateTime ft = OPCTimeToDateTime(pftTimeStamps[0]);
					TextBox_TimeStamp.Text = ft.ToString();
					Control.CheckForIllegalCrossThreadCalls = true;
				}
				else
				{
					String pErrorString="";
					pIBHOPCServer.GetErrorString(pErrors[0], iLocale_ID, out pErrorString);
					MessageBox.Show(pErrorString, "Error in OnReadComplete", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			catch( Exception ex)
			{	
				MessageBox.Show(ex.Message, "Error in OnReadComplete", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		// Implements the OnWriteComplete method of IOPCDataCallback interface
		// to receive informations about the status of the asynchroneous  
		// write
		public virtual void OnWriteComplete( int dwTransid, int hGroup, int hrMastererr, int dwCount, int[] pClienthandles, int[] pErrors) 
		{
			if (InvokeRequired)
			{
				BeginInvoke(new Action(() => OnWriteComplete(dwTransid, hGroup, hrMastererr, dwCount, pClienthandles, pErrors)));
				return;
			}

			// Convert the value of Result in the human-readable MessageText
			Control.CheckForIllegalCrossThreadCalls = false;
			String pErrorString = "";
			// The result code is converted to text even when it is zero, so a successful write
			// also shows the server's message for that code.
			pIBHOPCServer.GetErrorString(pErrors[0], iLocale_ID, out pErrorString);
			TextBox_WriteResult.Text = pErrorString;
			Control.CheckForIllegalCrossThreadCalls = true;
		}

		// Implements the OnCancelComplete method of IOPCDataCallback interface
		// to receive informations about a cancelation  
		public virtual void OnCancelComplete( int dwTransid, int hGroup) 
		{

			// nothing to do in this sample
		}

		/// <summary>
		/// Runs when the form loads: until Start succeeds, only the Start button is usable.
		/// </summary>
		private void ZalnoNo_Load(object sender, System.EventArgs e)
		{
			ReadFromOpc.Enabled = false;
			WriteOpc.Enabled = false;
			ExitALVOVIKOpc.Enabled = false;
			CheckBox_Active.Enabled = false;
			TextBox_WriteValue.Text = "0";
		}

		//
		// OPCTimeToDateTime
		//
		// convert the filetime from the OPC server into
		// a variable with type DateTime (UTC)
		//
		// ft: the filetime from the OPC server (type: original type from OPC Server)
		//
		// check the MSDN - documentation of filetime -
		//  we get the filetime from the opc server as 
		//  two int-values (dwLowDatetime and dwHighDatetime)
		//
		private DateTime OPCTimeToDateTime (OpcRcw.Da.FILETIME ft)
		{

			// The two FILETIME halves arrive as signed ints. A negative low half stands for the
			// unsigned value low + 2^32, which the else branch gets by adding one to the high half
			// before the shift. Example: high 1, low -1 gives ((1 + 1) << 32) + (-1) = 8589934591,
			// the same as (1 << 32) + 4294967295.
			long lTim = ft.dwHighDateTime;

			if (ft.dwLowDateTime >= 0)
				lTim = (lTim << 32) + ft.dwLowDateTime;
			else
				lTim = ((lTim + 1) << 32) + ft.dwLowDateTime;

			// FromFileTimeUtc reads the count as 100-nanosecond intervals since the FILETIME epoch
			// and throws ArgumentOutOfRangeException for a negative count; the callers' catch
			// blocks then show the message.
			return DateTime.FromFileTimeUtc (lTim);
		}

		//
		// convert the value from the parameter quality in a
		// more readable format in the return value of the function
		//
		// see also the description of the OPC Data Access Spec 2.05a
		// for a complete explanation of the qualities type
		//
		private string GetOPCQuality (long wQuality)
		{
			// Names only the listed codes; every other value returns "Not handled". The callbacks
			// pass a short quality, which is widened to long before the switch. For example, 192
			// gives "Good", and 193 gives "Not handled".
			string strQuality = "";
			switch ((wQuality))
			{
				case  0: strQuality = "Bad";
					break;

				case 4: strQuality="BadConfigurationError" ;
					break;
				case 8: strQuality="BadNotConnected" ;
					break;
				case 12:strQuality="BadDeviceFailure" ;
					break;
				case 16: strQuality="BadSensorFailure" ;
					break;
				case 24: strQuality="BadCommFailure" ;
					break;
				case 28: strQuality="BadOutOfService" ;
					break;
				case 32: strQuality="BadWaitingForInitialData" ;
					break;

				case 84:strQuality="UncertainEGUExceeded" ;
					break;
				case 88:strQuality="UncertainSubNormal" ;
					break;

				case 192:strQuality="Good" ;
					break;

				default:strQuality="Not handled";
					break;
			}

			return strQuality;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only the designer's component container is disposed here; the OPC objects are
			// released by the Exit handler.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Label12 = new System.Windows.Forms.Label();
			this.GroupBox2 = new System.Windows.Forms.GroupBox();
			this.Label8 = new System.Windows.Forms.Label();
			this.Label7 = new System.Windows.Forms.Label();
			this.TextBox_WriteResult = new System.Windows.Forms.TextBox();
			this.TextBox_WriteValue = new System.Windows.Forms.TextBox();
			this.Label3 = new System.Windows.Forms.Label();
			this.Label2 = new System.Windows.Forms.Label();
			this.Label1 = new System.Windows.Forms.Label();
			this.TextBox_TimeStamp = new System.Windows.Forms.TextBox();
			this.TextBox_ReadQuality = new System.Windows.Forms.TextBox();
			this.TextBox_ReadVal = new System.Windows.Forms.TextBox();
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.Label11 = new System.Windows.Forms.Label();
			this.Label10 = new System.Windows.Forms.Label();
			this.Label9 = new System.Windows.Forms.Label();
			this.Label6 = new System.Windows.Forms.Label();
			this.Label5 = new System.Windows.Forms.Label();
			this.Label4 = new System.Windows.Forms.Label();
			this.TextBox_TimeStamp1 = new System.Windows.Forms.TextBox();
			this.TextBox_TimeStamp0 = new System.Windows.Forms.TextBox();
			this.TextBox_DataQuality1 = new System.Windows.Forms.TextBox();
			this.TextBox_DataQuality0 = new System.Windows.Forms.TextBox();
			this.TextBox_DataValue1 = new System.Windows.Forms.TextBox();
			this.TextBox_DataValue0 = new System.Windows.Forms.TextBox();
			this.CheckBox_Active = new System.Windows.Forms.CheckBox();
			this.ExitALVOVIKOpc = new System.Windows.Forms.Button();
			this.WriteOpc = new System.Windows.Forms.Button();
			this.ReadFromOpc = new System.Windows.Forms.Button();
			this.StartALVOVIKOpc = new System.Windows.Forms.Button();
			this.GroupBox2.SuspendLayout();
			this.GroupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// Label12
			// 
			this.Label12.AutoSize = true;
			this.Label12.Location = new System.Drawing.Point(40, 312);
			this.Label12.Name = "Label12";
			this.Label12.Size = new System.Drawing.Size(500, 13);
			this.Label12.TabIndex = 23;
			this.Label12.Text = "PleaseNote: In order to run the sample, the PLC \"Steuerung1\" needs to be configur" +
				"ed in the OPC Server";
			// 
			// GroupBox2
			// 
			this.GroupBox2.Controls.Add(this.Label8);
			this.GroupBox2.Controls.Add(this.Label7);
			this.GroupBox2.Controls.Add(this.TextBox_WriteResult);
			this.GroupBox2.Controls.Add(this.TextBox_WriteValue);
			this.GroupBox2.Controls.Add(this.Label3);
			this.GroupBox2.Controls.Add(this.Label2);
			this.GroupBox2.Controls.Add(this.Label1);
			this.GroupBox2.Controls.Add(this.TextBox_TimeStamp);
			this.GroupBox2.Controls.Add(this.TextBox_ReadQuality);
			this.GroupBox2.Controls.Add(this.TextBox_ReadVal);
			this.GroupBox2.Location = new System.Drawing.Point(176, 16);
			this.GroupBox2.Name = "GroupBox2";
			this.GroupBox2.Size = new System.Drawing.Size(392, 136);
			this.GroupBox2.TabIndex = 22;
			this.GroupBox2.TabStop = false;
			this.GroupBox2.Text = "Read / Write";
			// 
			// Label8
			// 
			this.Label8.AutoSize = true;
			this.Label8.Location = new System.Drawing.Point(200, 80);
			this.Label8.Name = "Label8";
			this.Label8.Size = new System.Drawing.Size(65, 13);
			this.Label8.TabIndex = 14;
			this.Label8.Text = "Write Result";
			// 
			// Label7
			// 
			this.Label7.AutoSize = true;
			this.Label7.Location = new System.Drawing.Point(24, 72);
			this.Label7.Name = "Label7";
			this.Label7.Size = new System.Drawing.Size(91, 13);
			this.Label7.TabIndex = 13;
			this.Label7.Text = "MW0 Write Value";
			// 
			// TextBox_WriteResult
			// 
			this.TextBox_WriteResult.Location = new System.Drawing.Point(128, 96);
			this.TextBox_WriteResult.Name = "TextBox_WriteResult";
			this.TextBox_WriteResult.Size = new System.Drawing.Size(248, 20);
			this.TextBox_WriteResult.TabIndex = 11;
			// 
			// TextBox_WriteValue
			// 
			this.TextBox_WriteValue.Location = new System.Drawing.Point(16, 96);
			this.TextBox_WriteValue.Name = "TextBox_WriteValue";
			this.TextBox_WriteValue.Size = new System.Drawing.Size(104, 20);
			this.TextBox_WriteValue.TabIndex = 10;
			// 
			// Label3
			// 
			this.Label3.AutoSize = true;
			this.Label3.Location = new System.Drawing.Point(272, 24);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(58, 13);
			this.Label3.TabIndex = 9;
			this.Label3.Text = "Timestamp";
			// 
			// Label2
			// 
			this.Label2.AutoSize = true;
			this.Label2.Location = new System.Drawing.Point(160, 24);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(39, 13);
			this.Label2.TabIndex = 8;
			this.Label2.Text = "Quality";
			// 
			// Label1
			// 
			this.Label1.AutoSize = true;
			this.Label1.Location = new System.Drawing.Point(24, 24);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(92, 13);
			this.Label1.TabIndex = 7;
			this.Label1.Text = "MW0 Read Value";
			// 
			// TextBox_TimeStamp
			// 
			this.TextBox_TimeStamp.Location = new System.Drawing.Point(240, 40);
			this.TextBox_TimeStamp.Name = "TextBox_TimeStamp";
			this.TextBox_TimeStamp.Size = new System.Drawing.Size(136, 20);
			this.TextBox_TimeStamp.TabIndex = 6;
			// 
			// TextBox_ReadQuality
			// 
			this.TextBox_ReadQuality.Location = new System.Drawing.Point(128, 40);
			this.TextBox_ReadQuality.Name = "TextBox_ReadQuality";
			this.TextBox_ReadQuality.Size = new System.Drawing.Size(104, 20);
			this.TextBox_ReadQuality.TabIndex = 5;
			// 
			// TextBox_ReadVal
			// 
			this.TextBox_ReadVal.Location = new System.Drawing.Point(16, 40);
			this.TextBox_ReadVal.Name = "TextBox_ReadVal";
			this.TextBox_ReadVal.Size = new System.Drawing.Size(104, 20);
			this.TextBox_ReadVal.TabIndex = 4;
			// 
			// GroupBox1
			// 
			this.GroupBox1.Controls.Add(this.Label11);
			this.GroupBox1.Controls.Add(this.Label10);
			this.GroupBox1.Controls.Add(this.Label9);
			this.GroupBox1.Controls.Add(this.Label6);
			this.GroupBox1.Controls.Add(this.Label5);
			this.GroupBox1.Controls.Add(this.Label4);
			this.GroupBox1.Controls.Add(this.TextBox_TimeStamp1);
			this.GroupBox1.Controls.Add(this.TextBox_TimeStamp0);
			this.GroupBox1.Controls.Add(this.TextBox_DataQuality1);
			this.GroupBox1.Controls.Add(this.TextBox_DataQuality0);
			this.GroupBox1.Controls.Add(this.TextBox_DataValue1);
			this.GroupBox1.Controls.Add(this.TextBox_DataValue0);
			this.GroupBox1.Controls.Add(this.CheckBox_Active);
			this.GroupBox1.Location = new System.Drawing.Point(24, 160);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(544, 136);
			this.GroupBox1.TabIndex = 21;
			this.GroupBox1.TabStop = false;
			this.GroupBox1.Text = "DataChange";
			// 
			// Label11
			// 
			this.Label11.AutoSize = true;
			this.Label11.Location = new System.Drawing.Point(304, 72);
			this.Label11.Name = "Label11";
			this.Label11.Size = new System.Drawing.Size(87, 13);
			this.Label11.TabIndex = 12;
			this.Label11.Text = "Timestamp MW2";
			// 
			// Label10
			// 
			this.Label10.AutoSize = true;
			this.Label10.Location = new System.Drawing.Point(200, 72);
			this.Label10.Name = "Label10";
			this.Label10.Size = new System.Drawing.Size(68, 13);
			this.Label10.TabIndex = 11;
			this.Label10.Text = "Quality MW2";
			// 
			// Label9
			// 
			this.Label9.AutoSize = true;
			this.Label9.Location = new System.Drawing.Point(88, 72);
			this.Label9.Name = "Label9";
			this.Label9.Size = new System.Drawing.Size(63, 13);
			this.Label9.TabIndex = 10;
			this.Label9.Text = "Value MW2";
			// 
			// Label6
			// 
			this.Label6.AutoSize = true;
			this.Label6.Location = new System.Drawing.Point(304, 24);
			this.Label6.Name = "Label6";
			this.Label6.Size = new System.Drawing.Size(87, 13);
			this.Label6.TabIndex = 9;
			this.Label6.Text = "Timestamp MW0";
			// 
			// Label5
			// 
			this.Label5.AutoSize = true;
			this.Label5.Location = new System.Drawing.Point(200, 24);
			this.Label5.Name = "Label5";
			this.Label5.Size = new System.Drawing.Size(68, 13);
			this.Label5.TabIndex = 8;
			this.Label5.Text = "Quality MW0";
			// 
			// Label4
			// 
			this.Label4.AutoSize = true;
			this.Label4.Location = new System.Drawing.Point(88, 24);
			this.Label4.Name = "Label4";
			this.Label4.Size = new System.Drawing.Size(63, 13);
			this.Label4.TabIndex = 7;
			this.Label4.Text = "Value MW0";
			// 
			// TextBox_TimeStamp1
			// 
			this.TextBox_TimeStamp1.Location = new System.Drawing.Point(296, 88);
			this.TextBox_TimeStamp1.Name = "TextBox_TimeStamp1";
			this.TextBox_TimeStamp1.Size = new System.Drawing.Size(232, 20);
			this.TextBox_TimeStamp1.TabIndex = 6;
			// 
			// TextBox_TimeStamp0
			// 
			this.TextBox_TimeStamp0.Location = new System.Drawing.Point(296, 40);
			this.TextBox_TimeStamp0.Name = "TextBox_TimeStamp0";
			this.TextBox_TimeStamp0.Size = new System.Drawing.Size(232, 20);
			this.TextBox_TimeStamp0.TabIndex = 5;
			// 
			// TextBox_DataQuality1
			// 
			this.TextBox_DataQuality1.Location = new System.Drawing.Point(184, 88);
			this.TextBox_DataQuality1.Name = "TextBox_DataQuality1";
			this.TextBox_DataQuality1.Size = new System.Drawing.Size(104, 20);
			this.TextBox_DataQuality1.TabIndex = 4;
			// 
			// TextBox_DataQuality0
			// 
			this.TextBox_DataQuality0.Location = new System.Drawing.Point(184, 40);
			this.TextBox_DataQuality0.Name = "TextBox_DataQuality0";
			this.TextBox_DataQuality0.Size = new System.Drawing.Size(104, 20);
			this.TextBox_DataQuality0.TabIndex = 3;
			// 
			// TextBox_DataValue1
			// 
			this.TextBox_DataValue1.Location = new System.Drawing.Point(72, 88);
			this.TextBox_DataValue1.Name = "TextBox_DataValue1";
			this.TextBox_DataValue1.Size = new System.Drawing.Size(104, 20);
			this.TextBox_DataValue1.TabIndex = 2;
			// 
			// TextBox_DataValue0
			// 
			this.TextBox_DataValue0.Location = new System.Drawing.Point(72, 40);
			this.TextBox_DataValue0.Name = "TextBox_DataValue0";
			this.TextBox_DataValue0.Size = new System.Drawing.Size(104, 20);
			this.TextBox_DataValue0.TabIndex = 1;
			// 
			// CheckBox_Active
			// 
			this.CheckBox_Active.AutoSize = true;
			this.CheckBox_Active.Location = new System.Drawing.Point(8, 64);
			this.CheckBox_Active.Name = "CheckBox_Active";
			this.CheckBox_Active.Size = new System.Drawing.Size(56, 17);
			this.CheckBox_Active.TabIndex = 0;
			this.CheckBox_Active.Text = "Active";
			this.CheckBox_Active.UseVisualStyleBackColor = true;
			this.CheckBox_Active.CheckedChanged += new System.EventHandler(this.CheckBox_Active_CheckedChanged);
			// 
			// ExitALVOVIKOpc
			// 
			this.ExitALVOVIKOpc.Location = new System.Drawing.Point(24, 120);
			this.ExitALVOVIKOpc.Name = "ExitALVOVIKOpc";
			this.ExitALVOVIKOpc.Size = new System.Drawing.Size(144, 24);
			this.ExitALVOVIKOpc.TabIndex = 20;
			this.ExitALVOVIKOpc.Text = "Exit ALVOVIK OPC Server";
			this.ExitALVOVIKOpc.UseVisualStyleBackColor = true;
			this.ExitALVOVIKOpc.Click += new System.EventHandler(this.ExitALVOVIKOpc_Click);
			// 
			// WriteOpc
			// 
			this.WriteOpc.Location = new System.Drawing.Point(24, 88);
			this.WriteOpc.Name = "WriteOpc";
			this.WriteOpc.Size = new System.Drawing.Size(144, 24);
			this.WriteOpc.TabIndex = 19;
			this.WriteOpc.Text = "Write MW0";
			this.WriteOpc.UseVisualStyleBackColor = true;
			this.WriteOpc.Click += new System.EventHandler(this.WriteOpc_Click);
			// 
			// ReadFromOpc
			// 
			this.ReadFromOpc.Location = new System.Drawing.Point(24, 56);
			this.ReadFromOpc.Name = "ReadFromOpc";
			this.ReadFromOpc.Size = new System.Drawing.Size(144, 24);
			this.ReadFromOpc.TabIndex = 18;
			this.ReadFromOpc.Text = "Read MW0";
			this.ReadFromOpc.UseVisualStyleBackColor = true;
			this.ReadFromOpc.Click += new System.EventHandler(this.ReadFromOpc_Click);
			// 
			// StartALVOVIKOpc
			// 
			this.StartALVOVIKOpc.Location = new System.Drawing.Point(24, 24);
			this.StartALVOVIKOpc.Name = "StartALVOVIKOpc";
			this.StartALVOVIKOpc.Size = new System.Drawing.Size(144, 24);
			this.StartALVOVIKOpc.TabIndex = 17;
			this.StartALVOVIKOpc.Text = "Start ALVOVIK OPC Server";
			this.StartALVOVIKOpc.UseVisualStyleBackColor = true;
			this.StartALVOVIKOpc.Click += new System.EventHandler(this.StartALVOVIKOpc_Click);
			// 
			// Form1
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(593, 341);
			this.Controls.Add(this.Label12);
			this.Controls.Add(this.GroupBox2);
			this.Controls.Add(this.GroupBox1);
			this.Controls.Add(this.ExitALVOVIKOpc);
			this.Controls.Add(this.WriteOpc);
			this.Controls.Add(this.ReadFromOpc);
			this.Controls.Add(this.StartALVOVIKOpc);
			this.Name = "Form1";
			this.Text = "IBHOPC C# Sample";
			this.Load += new System.EventHandler(this.ZalnoNo_Load);
			this.GroupBox2.ResumeLayout(false);
			this.GroupBox2.PerformLayout();
			this.GroupBox1.ResumeLayout(false);
			this.GroupBox1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}

' Nested classes of DataClass, each holding the settings of one ggplot2 facet or theme layer as
' string and Boolean properties backed by private fields, with read-only Text, Image and ToolTip
' values for display. Most of them turn those settings into one R call through a read-only RCode
' property. That string always ends in ") + " and a newline, so layers can be joined one after
' another into a single plot expression. Every RCode follows the same steps: open the call, add
' each argument as "name=value, ", cut the last separator, then close the call. Some values are
' wrapped in double quotes and others are put in raw, so each field has to hold text that is valid
' R in that position.
Imports System.Windows.Forms.MenuStrip
Imports System.ComponentModel
Imports FastColoredTextBoxNS
Imports unvell.ReoGrid
Imports Xceed.Wpf.AvalonDock.Layout
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Threading
Imports System.Management

Partial Public Class DataClass


#Region "new layers"

#Region "facets"
	
	Partial Public Class facet_grid
	
		''' <summary>
		''' Builds the R call as a two-sided formula followed by named arguments. An empty side
		''' becomes "." so the formula stays valid. For example, Rows="" and Cols="cyl" give
		''' "facet_grid(. ~ cyl, " before the named arguments.
		''' </summary>
		Public ReadOnly Property RCode() As String 
		Get
			Dim c As String = ""
			c &= "facet_grid("
			' Rows is compared with "", not tested for Nothing, so the property has to hold a
			' string. Whitespace is not trimmed, so " " would go into the formula as written.
			If Rows = "" Then
				c &= "."
			Else 
				c &= Rows
			End If
			c &= " ~ "
			' The ", " after the column side separates the formula from the named arguments that
			' follow. The formula has to come first because it is the only argument without a
			' name.
			If Cols = "" Then 
				c &= ". , "
			Else
				c &= Cols & ", "
			End If
			' margins is put in without quotes, so it must be an R expression such as FALSE or
			' c("a").
			If margins<>"" Then c &= "margins=" & margins  & ", "
			' scales and space are wrapped in Chr(34) with no escaping. A value that contains a
			' double quote would therefore end the R string early.
			If scales<>"" Then c &= "scales =" &Chr(34) & scales & Chr(34) & ", "
			If Me.space<>"" Then c &= "space  =" &Chr(34) & Me.space & Chr(34)  & ", "
			If shrink Then
				c &= "shrink=TRUE, "
			Else
				c &= "shrink=FALSE, "
			End If
			' labeller is put in without quotes, so it is read in R as a function name or call.
			If Me.labeller<>"" Then c &= "labeller=" & Me.labeller  & ", "
			If as_table Then
				c &= "as.table=TRUE, "
			Else
				c &= "as.table=FALSE, "
			End If
			If  Me.switch<>"" Then c &= "switch=" &Chr(34) & Me.switch & Chr(34)  & ", "
			If drop Then
				c &= "drop=TRUE, "
			Else
				c &= "drop=FALSE, "
			End If
			' The Boolean arguments are always added, so the text always ends in ", " here, and
			' this cut removes that separator before the call is closed.
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			' The trailing " + " and line break let the caller append the next layer straight
			' after this one. The caller has to handle the final "+" at the end of the chain.
			c &= ") + " & vbNewLine
			Return c
		End Get
	End Property
	End Class
	
	''' <summary>
	''' Settings for a one-sided-formula wrap facet. The field initializers set the values used for
	''' a newly created instance.
	''' </summary>
	<Serializable()> Public Class facet_wrap
		''' <summary>
		''' Reference to the Plot that owns this layer. RCode does not read it.
		''' </summary>
		Public parent As Plot
		''' <summary>
		''' RCode does not read this flag, so the caller decides whether a disabled layer's code is
		''' left out.
		''' </summary>
		Private m_IsEnabled As Boolean = True
		Private m_facets As String = ""
		''' <summary>
		''' nCol and nRow are strings so that an empty value can mean "leave the argument out". Any
		''' text other than empty is put into R as written, so it must be a number or a valid
		''' expression.
		''' </summary>
		Private m_nCol As String = ""
		Private m_nRow As String = ""
		Private m_scales As String = "fixed"
		Private m_shrink As Boolean = True
		Private m_labeller As String = "label_value"
		Private m_as_table As Boolean = True
		Private m_drop As Boolean = True
		''' <summary>
		''' dir and strip_position default to "h" and "top", and both are put into the R call in
		''' quotes.
		''' </summary>
		Private m_dir As String = "h"
		Private m_strip_position As String = "top"
		''' <summary>
		''' Fixed display name, separate from the settings that make up the R code.
		''' </summary>
		Public ReadOnly Property Text As String
		Get
			Return "facet_wrap"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			' A pack URI to an image resource in the Norvetix assembly. A wrong path only shows up
			' when the image is loaded.
			Return "/Norvetix;component/Images/facet_wrap.png"
		End Get
		End Property
		''' <summary>
		''' Serialization stores the private m_ fields, so renaming or removing one changes how
		''' saved layers are read back.
		''' </summary>
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "Wrap a 1D ribbon Of panels into 2D."
		End Get
		End Property
		Public Property facets As String
		Get
			Return m_facets
		End Get
		Set(value As String)
			m_facets=value
		End Set
		End Property
		Public Property nCol As String
		Get
			Return m_nCol
		End Get
		Set(value As String)
			m_nCol=value
		End Set
		End Property
		Public Property nRow As String
		Get
			Return m_nRow
		End Get
		Set(value As String)
			m_nRow=value
		End Set
		End Property
		Public Property scales As String
		Get
			Return m_scales
		End Get
		Set(value As String)
			m_scales=value
		End Set
		End Property
		Public Property shrink As Boolean
		Get
			Return m_shrink
		End Get
		Set(value As Boolean)
			m_shrink=value
		End Set
		End Property
		Public Property labeller As String
		Get
			Return m_labeller
		End Get
		Set(value As String)
			m_labeller=value
		End Set
		End Property
		Public Property as_table As Boolean
		Get
			Return m_as_table
		End Get
		Set(value As Boolean)
			m_as_table=value
		End Set
		End Property
		Public Property drop As Boolean
		Get
			Return m_drop
		End Get
		Set(value As Boolean)
			m_drop=value
		End Set
		End Property
		Public Property dir As String
		Get
			Return m_dir
		End Get
		Set(value As String)
			m_dir=value
		End Set
		End Property
		Public Property strip_position As String
		Get
			Return m_strip_position
		End Get
		Set(value As String)
			m_strip_position=value
		End Set
		End Property
		''' <summary>
		''' With the defaults and facets="cyl" the result is "facet_wrap(~cyl, scales =\"fixed\",
		''' shrink=TRUE, labeller=label_value, as.table=TRUE, drop=TRUE, dir  =\"h\", strip.position
		''' =\"top\") + " followed by a newline.
		''' </summary>
		Public ReadOnly Property RCode() As String
		Get
			Dim c As String = ""
			' facets follows "~" directly to form a one-sided formula, so facets="a + b" gives
			' "facet_wrap(~a + b, ...". The formula must stay first because it is the only unnamed
			' argument. With facets empty it is "~.", one panel.
			c &= "facet_wrap(~"
			If facets<>"" Then c &= facets & ", " Else c &= "., "
			' nrow and ncol go in only when set. R matches named arguments by name, so their order
			' here does not affect the result.
			If nRow<>"" Then c &= "nrow=" & nRow & ", "
			If nCol<>"" Then c &= "ncol=" & nCol & ", "
			' An empty scales leaves the argument out, so R's own default applies. Any other text
			' is passed in quotes.
			If scales<>"" Then c &= "scales =" &Chr(34) & scales & Chr(34) & ", "
			If shrink Then
				c &= "shrink=TRUE, "
			Else 
				c &= "shrink=FALSE, "
			End If
			If labeller<>"" Then c &= "labeller=" & labeller & ", "
			If as_table Then
				c &= "as.table=TRUE, "
			Else 
				c &= "as.table=FALSE, "
			End If
			If drop Then
				c &= "drop=TRUE, "
			Else 
				c &= "drop=FALSE, "
			End If
			' dir and strip_position are the last arguments. Their trailing ", " is removed by the
			' cut that follows.
			If  dir<>"" Then c &= "dir  =" & Chr(34) & dir & Chr(34)  & ", "
			If  strip_position<>"" Then c &= "strip.position  =" & Chr(34) & strip_position & Chr(34)  & ", "
			' The Boolean arguments above are always added, so this cut always removes a
			' separator.
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			c &= ") + " & vbNewLine
			Return c
		End Get
		End Property
	End Class
	
	''' <summary>
	''' The grid facet with paging from the ggforce package. The R call is qualified with the
	''' package name, so R must have that package installed but does not need it loaded with
	''' library().
	''' </summary>
	<Serializable()> Public Class facet_grid_paginate
		Public parent As Plot
		Private m_IsEnabled As Boolean = True
		Private m_Rows As String = ""
		Private m_Cols As String = ""
		Private m_margins As String = "FALSE"
		Private m_scales As String = "fixed"
		Private m_space As String = "fixed"
		Private m_shrink As Boolean = True
		Private m_labeller As String = "label_value"
		Private m_as_table As Boolean = True
		Private m_switch As String = ""
		Private m_drop As Boolean = True
		''' <summary>
		''' ncol and nrow set the grid size of each page, and page chooses which page is drawn. All
		''' three are put into R raw.
		''' </summary>
		Private m_ncol As String = ""
		Private m_nrow As String = ""
		''' <summary>
		''' page starts at "1", so the first page is drawn unless the value is changed or cleared.
		''' </summary>
		Private m_page As String = "1"
		Private m_byrow As Boolean = True
		Public ReadOnly Property Text As String
		Get
			Return "facet_grid_paginate"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			Return "/Norvetix;component/Images/facet_grid_paginate.png"
		End Get
		End Property
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "Split facet_grid over multiple plots"
		End Get
		End Property
		Public Property Rows As String
		Get
			Return m_Rows
		End Get
		Set(value As String)
			m_Rows=value
		End Set
		End Property
		Public Property Cols As String
		Get
			Return m_Cols
		End Get
		Set(value As String)
			m_Cols=value
		End Set
		End Property
		Public Property margins As String
		Get
			Return m_margins
		End Get
		Set(value As String)
			m_margins=value
		End Set
		End Property
		Public Property scales As String
		Get
			Return m_scales
		End Get
		Set(value As String)
			m_scales=value
		End Set
		End Property
		Public Property space As String
		Get
			Return m_space
		End Get
		Set(value As String)
			m_space=value
		End Set
		End Property
		Public Property shrink As Boolean
		Get
			Return m_shrink
		End Get
		Set(value As Boolean)
			m_shrink=value
		End Set
		End Property
		Public Property labeller As String
		Get
			Return m_labeller
		End Get
		Set(value As String)
			m_labeller=value
		End Set
		End Property
		Public Property as_table As Boolean
		Get
			Return m_as_table
		End Get
		Set(value As Boolean)
			m_as_table=value
		End Set
		End Property
		Public Property switch As String
		Get
			Return m_switch
		End Get
		Set(value As String)
			m_switch=value
		End Set
		End Property
		Public Property drop As Boolean
		Get
			Return m_drop
		End Get
		Set(value As Boolean)
			m_drop=value
		End Set
		End Property
		Public Property ncol As String
		Get
			Return m_ncol
		End Get
		Set(value As String)
			m_ncol=value
		End Set
		End Property
		Public Property nrow As String
		Get
			Return m_nrow
		End Get
		Set(value As String)
			m_nrow=value
		End Set
		End Property
		Public Property page As String
		Get
			Return m_page
		End Get
		Set(value As String)
			m_page=value
		End Set
		End Property
		Public Property byrow As Boolean
		Get
			Return m_byrow
		End Get
		Set(value As Boolean)
			m_byrow=value
		End Set
		End Property
		''' <summary>
		''' Same steps as the plain grid facet, plus the paging arguments. With the defaults the
		''' result is "ggforce::facet_grid_paginate(. ~ . , margins=FALSE, scales =\"fixed\", space
		''' =\"fixed\", shrink=TRUE, labeller=label_value, as.table=TRUE, drop=TRUE, page=1,
		''' byrow=TRUE) + " followed by a newline.
		''' </summary>
		Public ReadOnly Property RCode() As String
		Get
			Dim c As String = ""
			c &= "ggforce::facet_grid_paginate("
			' Leaving both Rows and Cols empty gives the formula ". ~ .", which yields a single
			' panel.
			If Rows = "" Then
				c &= "."
			Else 
				c &= Rows
			End If
			c &= " ~ "
			If Cols = "" Then 
				c &= ". , "
			Else
				c &= Cols & ", "
			End If
			If margins<>"" Then c &= "margins=" & margins  & ", "
			If scales<>"" Then c &= "scales =" &Chr(34) & scales & Chr(34) & ", "
			If Me.space<>"" Then c &= "space  =" &Chr(34) & Me.space & Chr(34)  & ", "
			If shrink Then
				c &= "shrink=TRUE, "
			Else
				c &= "shrink=FALSE, "
			End If
			If Me.labeller<>"" Then c &= "labeller=" & Me.labeller  & ", "
			If as_table Then
				c &= "as.table=TRUE, "
			Else
				c &= "as.table=FALSE, "
			End If
			If  Me.switch<>"" Then c &= "switch=" &Chr(34) & Me.switch & Chr(34)  & ", "
			If drop Then
				c &= "drop=TRUE, "
			Else
				c &= "drop=FALSE, "
			End If
			' Each paging value is put in without quotes, so it must be a numeric literal or an R
			' expression. An empty value leaves the argument out.
			If ncol<>"" Then c &= "ncol=" & ncol  & ", "
			If nrow<>"" Then c &= "nrow=" & nrow  & ", "
			If page<>"" Then c &= "page=" & page  & ", "
			' byrow is a Boolean, so it is always written and cannot be left to R's default.
			If  byrow  Then
				c &= "byrow=TRUE, "
			Else
				c &= "byrow=FALSE, "
			End If
			' Since byrow is always added last, this cut always applies.
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			c &= ") + " & vbNewLine
			Return c
		End Get
		End Property
	End Class
	
	''' <summary>
	''' The wrap facet with paging from ggforce. It has the same settings as the plain wrap facet
	''' plus switch and page.
	''' </summary>
	<Serializable()> Public Class facet_wrap_paginate
		Public parent As Plot
		Private m_IsEnabled As Boolean = True
		Private m_facets As String = ""
		Private m_nCol As String = ""
		Private m_nRow As String = ""
		Private m_scales As String = "fixed"
		Private m_shrink As Boolean = True
		Private m_labeller As String = "label_value"
		Private m_as_table As Boolean = True
		Private m_drop As Boolean = True
		Private m_dir As String = "h"
		Private m_strip_position As String = "top"
		Private m_switch As String = ""
		''' <summary>
		''' Defaults to the first page. Clearing it leaves the page argument out of the call.
		''' </summary>
		Private m_page As String = "1"
		Public ReadOnly Property Text As String
		Get
			Return "facet_wrap_paginate"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			Return "/Norvetix;component/Images/facet_wrap_paginate.png"
		End Get
		End Property
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "Split facet_wrap over multiple plots"
		End Get
		End Property
		Public Property facets As String
		Get
			Return m_facets
		End Get
		Set(value As String)
			m_facets=value
		End Set
		End Property
		Public Property nCol As String
		Get
			Return m_nCol
		End Get
		Set(value As String)
			m_nCol=value
		End Set
		End Property
		Public Property nRow As String
		Get
			Return m_nRow
		End Get
		Set(value As String)
			m_nRow=value
		End Set
		End Property
		Public Property scales As String
		Get
			Return m_scales
		End Get
		Set(value As String)
			m_scales=value
		End Set
		End Property
		Public Property shrink As Boolean
		Get
			Return m_shrink
		End Get
		Set(value As Boolean)
			m_shrink=value
		End Set
		End Property
		Public Property labeller As String
		Get
			Return m_labeller
		End Get
		Set(value As String)
			m_labeller=value
		End Set
		End Property
		Public Property as_table As Boolean
		Get
			Return m_as_table
		End Get
		Set(value As Boolean)
			m_as_table=value
		End Set
		End Property
		Public Property drop As Boolean
		Get
			Return m_drop
		End Get
		Set(value As Boolean)
			m_drop=value
		End Set
		End Property
		Public Property dir As String
		Get
			Return m_dir
		End Get
		Set(value As String)
			m_dir=value
		End Set
		End Property
		Public Property strip_position As String
		Get
			Return m_strip_position
		End Get
		Set(value As String)
			m_strip_position=value
		End Set
		End Property
		Public Property switch As String
		Get
			Return m_switch
		End Get
		Set(value As String)
			m_switch=value
		End Set
		End Property
		Public Property page As String
		Get
			Return m_page
		End Get
		Set(value As String)
			m_page=value
		End Set
		End Property
		
		''' <summary>
		''' The formula comes first, and the named arguments follow in a fixed order. page and
		''' switch are placed between as.table and drop, which is allowed because R matches them by
		''' name.
		''' </summary>
		Public ReadOnly Property RCode() As String
		Get
			Dim c As String = ""
			c &= "ggforce::facet_wrap_paginate(~"
			' An empty facets gives "~." and so a single panel.
			If facets<>"" Then c &= facets & ", " Else c &= "., "
			If nRow<>"" Then c &= "nrow=" & nRow & ", "
			If nCol<>"" Then c &= "ncol=" & nCol & ", "
			If scales<>"" Then c &= "scales =" &Chr(34) & scales & Chr(34) & ", "
			If shrink Then
				c &= "shrink=TRUE, "
			Else 
				c &= "shrink=FALSE, "
			End If
			If labeller<>"" Then c &= "labeller=" & labeller & ", "
			If as_table Then
				c &= "as.table=TRUE, "
			Else 
				c &= "as.table=FALSE, "
			End If
			' page is put in raw as "page =<value>". switch is wrapped in quotes.
			If page<>"" Then c &= "page =" & page & ", "
			If  switch<>"" Then c &= "switch =" &Chr(34) & switch & Chr(34) & ", "			
			If drop Then
				c &= "drop=TRUE, "
			Else 
				c &= "drop=FALSE, "
			End If
			If  dir<>"" Then c &= "dir  =" & Chr(34) & dir & Chr(34)  & ", "
			If  strip_position<>"" Then c &= "strip.position  =" & Chr(34) & strip_position & Chr(34)  & ", "
			' drop is always written before the optional dir and strip_position, so the text
			' always ends in ", " and this cut always applies.
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			c &= ") + " & vbNewLine
			Return c
		End Get
		End Property
	End Class

	''' <summary>
	''' Settings for the ggforce zoom facet. The x, y and xy fields name what to zoom on and are put
	''' into R as expressions, not as quoted strings.
	''' </summary>
	<Serializable()> Public Class facet_zoom
		Public parent As Plot
		Private m_IsEnabled As Boolean = True
		''' <summary>
		''' x, y and xy are emitted independently. Setting more than one passes all of them to R,
		''' and nothing here checks for conflicts.
		''' </summary>
		Private m_x As String = ""
		Private m_y As String = ""
		Private m_xy As String = ""
		Private m_zoom_data As String = ""
		''' <summary>
		''' xlim and ylim go in raw, so they must be complete R vectors such as c(0, 10), giving
		''' "xlim=c(0, 10)".
		''' </summary>
		Private m_xlim As String = ""
		Private m_ylim As String = ""
		''' <summary>
		''' split starts False and horizontal starts True. Both are always written as TRUE or FALSE.
		''' </summary>
		Private m_split As Boolean = False
		Private m_horizontal As Boolean = True
		''' <summary>
		''' zoom_size starts as "2" and goes into R as a number. Clearing it leaves the argument
		''' out.
		''' </summary>
		Private m_zoom_size As String = "2"
		Private m_show_area As Boolean = True
		Private m_shrink As Boolean = True
		Public ReadOnly Property Text As String
		Get
			Return "facet_zoom"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			Return "/Norvetix;component/Images/facet_zoom.png"
		End Get
		End Property
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "Facet data for zoom with context"
		End Get
		End Property
		Public Property x As String
		Get
			Return m_x
		End Get
		Set(value As String)
			m_x=value
		End Set
		End Property
		Public Property y As String
		Get
			Return m_y
		End Get
		Set(value As String)
			m_y=value
		End Set
		End Property
		Public Property xy As String
		Get
			Return m_xy
		End Get
		Set(value As String)
			m_xy=value
		End Set
		End Property
		Public Property zoom_data As String
		Get
			Return m_zoom_data
		End Get
		Set(value As String)
			m_zoom_data=value
		End Set
		End Property
		Public Property xlim As String
		Get
			Return m_xlim
		End Get
		Set(value As String)
			m_xlim=value
		End Set
		End Property
		Public Property ylim As String
		Get
			Return m_ylim
		End Get
		Set(value As String)
			m_ylim=value
		End Set
		End Property
		Public Property split As Boolean
		Get
			Return m_split
		End Get
		Set(value As Boolean)
			m_split=value
		End Set
		End Property
		Public Property horizontal As Boolean
		Get
			Return m_horizontal
		End Get
		Set(value As Boolean)
			m_horizontal=value
		End Set
		End Property
		Public Property zoom_size As String
		Get
			Return m_zoom_size
		End Get
		Set(value As String)
			m_zoom_size=value
		End Set
		End Property
		Public Property show_area As Boolean
		Get
			Return m_show_area
		End Get
		Set(value As Boolean)
			m_show_area=value
		End Set
		End Property
		Public Property shrink As Boolean
		Get
			Return m_shrink
		End Get
		Set(value As Boolean)
			m_shrink=value
		End Set
		End Property
		''' <summary>
		''' Only the arguments that were set are written, and split, horizontal, show.area and
		''' shrink are always added. With only x="Sepal.Length" set, the result starts
		''' "ggforce::facet_zoom(x=Sepal.Length, split=FALSE, horizontal=TRUE, zoom.size=2, ".
		''' </summary>
		Public ReadOnly Property RCode() As String
		Get
			Dim c As String = ""
			c &= "ggforce::facet_zoom("
			If x<>"" Then c &= "x=" & x & ", "
			If y<>"" Then c &= "y=" & y & ", "
			if xy<>"" Then c &= "xy=" & xy & ", "
			' zoom_data is written under the R name zoom.data. Underscores in field names become
			' dots wherever R uses dotted argument names.
			If zoom_data<>"" Then c &= "zoom.data=" & zoom_data & ", "
			If Me.xlim<>"" Then c &= "xlim=" & Me.xlim & ", "
			If Me.ylim<>"" Then c &= "ylim=" & Me.ylim & ", "
			If split Then
				c &= "split=TRUE, "
			Else 
				c &= "split=FALSE, "
			End If
			If horizontal Then
				c &= "horizontal=TRUE, "
			Else 
				c &= "horizontal=FALSE, "
			End If
			If zoom_size<>"" Then c &= "zoom.size=" & zoom_size & ", "
			If show_area Then
				c &= "show.area=TRUE, "
			Else 
				c &= "show.area=FALSE, "
			End If
			If shrink Then
				c &= "shrink=TRUE, "
			Else 
				c &= "shrink=FALSE, "
			End If
			' The Boolean arguments at the end always leave a trailing ", ", so this cut always
			' applies.
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			c &= ") + " & vbNewLine
			Return c
		End Get
		End Property
	End Class


	''' <summary>
	''' Settings for the geographic facet from the geofacet package. The panels are arranged by a
	''' named grid layout rather than in rows and columns.
	''' </summary>
	<Serializable()> Public Class facet_geo
		Public parent As Plot
		Private m_IsEnabled As Boolean = True
		Private m_facets As String = ""
		''' <summary>
		''' The quotes are stored in the field value itself, because RCode puts grid in raw. A grid
		''' name typed without quotes would be read in R as a variable. A grid data frame object can
		''' be given this way too.
		''' </summary>
		Private m_grid As String = Chr(34) &"us_state_grid1" & Chr(34)
		Private m_label As String = ""
		Private m_move_axes As Boolean = True
		Private m_scales As String = "fixed"
		Private m_shrink As Boolean = True
		Private m_labeller As String = "label_value"
		Private m_drop As Boolean = True
		Private m_strip_position As String = "top"
		Public ReadOnly Property Text As String
		Get
			Return "facet_geo"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			Return "/Norvetix;component/Images/facet_geo.png"
		End Get
		End Property
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "Arrange a sequence of geographical panels into a grid that preserves some geographical orientation"
		End Get
		End Property
		Public Property facets As String
		Get
			Return m_facets
		End Get
		Set(value As String)
			m_facets=value
		End Set
		End Property
		Public Property grid As String
		Get
			Return m_grid
		End Get
		Set(value As String)
			m_grid=value
		End Set
		End Property
		Public Property label As String
		Get
			Return m_label
		End Get
		Set(value As String)
			m_label=value
		End Set
		End Property
		Public Property move_axes As Boolean
		Get
			Return m_move_axes
		End Get
		Set(value As Boolean)
			m_move_axes=value
		End Set
		End Property
		Public Property scales As String
		Get
			Return m_scales
		End Get
		Set(value As String)
			m_scales=value
		End Set
		End Property
		Public Property shrink As Boolean
		Get
			Return m_shrink
		End Get
		Set(value As Boolean)
			m_shrink=value
		End Set
		End Property
		Public Property labeller As String
		Get
			Return m_labeller
		End Get
		Set(value As String)
			m_labeller=value
		End Set
		End Property
		Public Property drop As Boolean
		Get
			Return m_drop
		End Get
		Set(value As Boolean)
			m_drop=value
		End Set
		End Property
		Public Property strip_position As String
		Get
			Return m_strip_position
		End Get
		Set(value As String)
			m_strip_position=value
		End Set
		End Property
		Public ReadOnly Property RCode() As String
		Get
			Dim c As String = ""
			' With the default grid and facets="state" the call starts
			' "geofacet::facet_geo(~state, grid=\"us_state_grid1\", move_axes=TRUE, ".
			c &= "geofacet::facet_geo(~"
			If facets<>"" Then c &= facets & ", " Else c &= "., "
			If grid<>"" Then c &= "grid=" & grid & ", "
			' label is put in raw, so a column name given here is passed to R as written.
			If label<>"" Then c &= "label=" & label & ", "
			If move_axes Then
				c &= "move_axes=TRUE, "
			Else 
				c &= "move_axes=FALSE, "
			End If
			If scales<>"" Then c &= "scales =" &Chr(34) & scales & Chr(34) & ", "
			If shrink Then
				c &= "shrink=TRUE, "
			Else 
				c &= "shrink=FALSE, "
			End If
			If labeller<>"" Then c &= "labeller=" & labeller & ", "
			If drop Then
				c &= "drop=TRUE, "
			Else 
				c &= "drop=FALSE, "
			End If
			' strip_position is the last argument. Its trailing ", " is removed by the cut below.
			If  strip_position<>"" Then c &= "strip.position  =" & Chr(34) & strip_position & Chr(34)  & ", "
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			c &= ") + " & vbNewLine
			Return c
		End Get
		End Property
	End Class

#End Region

#Region "themes"
	''' <summary>
	''' A theme layer with only a base font size and a font family. Its Image path is the same one
	''' the other theme classes use.
	''' </summary>
	<Serializable()> Public Class theme_grey
		Public parent As Plot
		Private m_IsEnabled As Boolean = True
		''' <summary>
		''' The default base size here is "11", while the other themes in this file start at "12".
		''' Because the value is not empty, the size is always written unless it is cleared.
		''' </summary>
		Private m_base_size As String = "11"
		Private m_base_family As String = ""
		Public ReadOnly Property Text As String
		Get
			Return "theme_grey"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			Return "/Norvetix;component/Images/themes.png"
		End Get
		End Property
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "The signature ggplot2 theme With a grey background And white gridlines, designed To put the data forward yet make comparisons easy."
		End Get
		End Property
		Public Property base_size As String
		Get
			Return m_base_size
		End Get
		Set(value As String)
			m_base_size=value
		End Set
		End Property
		Public Property base_family As String
		Get
			Return m_base_family
		End Get
		Set(value As String)
			m_base_family=value
		End Set
		End Property
		
		''' <summary>
		''' Arguments are added only when their value is not empty. If both are cleared, nothing
		''' ends in ", ", so the cut does nothing and the result is "theme_grey() + " followed by a
		''' newline.
		''' </summary>
		Public ReadOnly Property RCode() As String
		Get
			Dim c As String = ""
			c &= "theme_grey("
			' base_size goes in raw as a number. base_family is wrapped in quotes, so a family
			' name that contains a double quote would break the R string.
			If base_size<>"" Then c &= "base_size=" & base_size  & ", "
			If base_family<>"" Then c &= "base_family=" &Chr(34) & base_family & Chr(34)  & ", "
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			c &= ") + " & vbNewLine
			Return c
		End Get
		End Property
	End Class
	
	''' <summary>
	''' Same structure and RCode steps as the grey theme, apart from the call name and a default
	''' base size of "12".
	''' </summary>
	<Serializable()> Public Class theme_bw
		Public parent As Plot
		Private m_IsEnabled As Boolean = True
		Private m_base_size As String = "12"
		Private m_base_family As String = ""
		Public ReadOnly Property Text As String
		Get
			Return "theme_bw"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			Return "/Norvetix;component/Images/themes.png"
		End Get
		End Property
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "The classic dark-On-light ggplot2 theme. May work better For presentations displayed With a projector."
		End Get
		End Property
		Public Property base_size As String
		Get
			Return m_base_size
		End Get
		Set(value As String)
			m_base_size=value
		End Set
		End Property
		Public Property base_family As String
		Get
			Return m_base_family
		End Get
		Set(value As String)
			m_base_family=value
		End Set
		End Property
		
		Public ReadOnly Property RCode() As String
		Get
			Dim c As String = ""
			c &= "theme_bw("
			If base_size<>"" Then c &= "base_size=" & base_size  & ", "
			If base_family<>"" Then c &= "base_family=" &Chr(34) & base_family & Chr(34)  & ", "
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			c &= ") + " & vbNewLine
			Return c
		End Get
		End Property
	End Class
	
	''' <summary>
	''' Same structure as the other theme classes. Only the call name and the tooltip differ.
	''' </summary>
	<Serializable()> Public Class theme_linedraw
		Public parent As Plot
		Private m_IsEnabled As Boolean = True
		Private m_base_size As String = "12"
		Private m_base_family As String = ""
		Public ReadOnly Property Text As String
		Get
			Return "theme_linedraw"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			Return "/Norvetix;component/Images/themes.png"
		End Get
		End Property
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "A theme With only black lines Of various widths On white backgrounds, reminiscent Of a line drawings. Serves a purpose similar To theme_bw. Note that this theme has some very thin lines (<< 1 pt) which some journals may refuse."
		End Get
		End Property
		Public Property base_size As String
		Get
			Return m_base_size
		End Get
		Set(value As String)
			m_base_size=value
		End Set
		End Property
		Public Property base_family As String
		Get
			Return m_base_family
		End Get
		Set(value As String)
			m_base_family=value
		End Set
		End Property
		
		Public ReadOnly Property RCode() As String
		Get
			Dim c As String = ""
			c &= "theme_linedraw("
			If base_size<>"" Then c &= "base_size=" & base_size  & ", "
			If base_family<>"" Then c &= "base_family=" &Chr(34) & base_family & Chr(34)  & ", "
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			c &= ") + " & vbNewLine
			Return c
		End Get
		End Property
	End Class
	''' <summary>
	''' Same structure as the other theme classes. The call name is "theme_light" and the default
	''' size is "12".
	''' </summary>
	<Serializable()> Public Class theme_light
		Public parent As Plot
		Private m_IsEnabled As Boolean = True
		Private m_base_size As String = "12"
		Private m_base_family As String = ""
		Public ReadOnly Property Text As String
		Get
			Return "theme_light"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			Return "/Norvetix;component/Images/themes.png"
		End Get
		End Property
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "A theme similar To theme_linedraw but With light grey lines And axes, To direct more attention towards the data."
		End Get
		End Property
		Public Property base_size As String
		Get
			Return m_base_size
		End Get
		Set(value As String)
			m_base_size=value
		End Set
		End Property
		Public Property base_family As String
		Get
			Return m_base_family
		End Get
		Set(value As String)
			m_base_family=value
		End Set
		End Property
		
		Public ReadOnly Property RCode() As String
		Get
			Dim c As String = ""
			c &= "theme_light("
			If base_size<>"" Then c &= "base_size=" & base_size  & ", "
			If base_family<>"" Then c &= "base_family=" &Chr(34) & base_family & Chr(34)  & ", "
			If c.EndsWith(", ") Then c=c.Substring(0,c.Length-2)
			c &= ") + " & vbNewLine
			Return c
		End Get
		End Property
	End Class
	
	<Serializable()> Partial Public Class theme_minimal
		''' <summary>
		''' Holds the same settings as the other theme classes.
		''' </summary>
		Public parent As Plot
		Private m_IsEnabled As Boolean = True
		Private m_base_size As String = "12"
		Private m_base_family As String = ""
		Public ReadOnly Property Text As String
		Get
			Return "theme_minimal"
		End Get
		End Property
		Public ReadOnly Property Image As String
		Get
			Return "/Norvetix;component/Images/themes.png"
		End Get
		End Property
		Public Property IsEnabled As Boolean
		Get
			Return m_IsEnabled
		End Get
		Set(value As Boolean)
			m_IsEnabled=value
		End Set
		End Property
		Public ReadOnly Property ToolTip As String
		Get
			Return "A minimalistic theme With no background annotations."
		End Get
		End Property
		Public Property base_size As String
		Get
			Return m_base_size
		End Get
		Set(value As String)
			m_base_size=value
		End Set
		End Property
		Public Property base_family As String
		Get
			Return m_base_family
		End Get
		Set(value As String)
			m_base_family=value
		End Set
		End Property
		
	End Class
	

#End Region


#End Region


End Class
	

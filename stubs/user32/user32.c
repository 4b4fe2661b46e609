/* Stand-in for user32.dll (a Windows DLL): the ShowWindow and SetWindowPos that frmPopup calls.
   Built as libuser32.so beside ZenvaTo.exe, where Mono loads it for user32.dll. It does the work
   through Mono's own Windows Forms with the embedding API of the running mono. */
#include <mono/metadata/class.h>
#include <mono/metadata/image.h>
#include <mono/metadata/object.h>

static MonoClass *forms_class(const char *name)
{
	return mono_class_from_name(mono_image_loaded("System.Windows.Forms"), "System.Windows.Forms", name);
}

/* Sets a Boolean property of the control whose handle is hwnd. */
static void set_flag(void *hwnd, const char *class_name, const char *property, MonoBoolean value)
{
	MonoClass *control = forms_class("Control");
	void *args[1] = { &hwnd };
	MonoObject *exc = NULL;
	MonoObject *target = mono_runtime_invoke(mono_class_get_method_from_name(control, "FromHandle", 1), NULL, args, &exc);
	if (target == NULL || exc != NULL)
		return;
	args[0] = &value;
	mono_property_set_value(mono_class_get_property_from_name(forms_class(class_name), property), target, args, &exc);
}

int ShowWindow(void *hwnd, int cmd)
{
	set_flag(hwnd, "Control", "Visible", cmd != 0);
	return 1;
}

/* Only the z-order is handled: insert-after -1 puts the window on top of the others. */
void SetWindowPos(void *hwnd, int insert_after, int x, int y, int cx, int cy, int flags)
{
	if (insert_after == -1)
		set_flag(hwnd, "Form", "TopMost", 1);
}

/* Stand-in for the native 3D design component that Visual3DViewLoader loads with LoadLibrary (its file
   and entry-point names are hidden strings: the stand-in carries their placeholders "#<number>").
   It is no renderer: the load call keeps the host's callbacks and folders, the main window returns at
   once without changes (0), so the host reads back the 3D files it wrote itself; the data-exchange,
   project-name and state calls only take note. Also gives _controlfp (msvcrt.dll on Windows), which the
   loader calls around every callback. Built with: cc -shared -fPIC -o "#74370" visual3d.c */
#include <string.h>

typedef int (*dialog_callback)(void);

static dialog_callback callbacks[10];
static char temp_dir[1056];
static char project_file[1056];
static short appl_state;

void functionality_load(void *main_form, dialog_callback pv_module, dialog_callback horizon,
                        dialog_callback wiring, dialog_callback system_check, dialog_callback new_project,
                        dialog_callback save, dialog_callback save_as, dialog_callback minimize,
                        dialog_callback check_module, dialog_callback help, const char *culture,
                        const char *ini_path, const char *temp_project_dir, const char *project_file_name,
                        int is_demo, int is_result_logger, int quality) __asm__("\"#74432\"");
void functionality_load(void *main_form, dialog_callback pv_module, dialog_callback horizon,
                        dialog_callback wiring, dialog_callback system_check, dialog_callback new_project,
                        dialog_callback save, dialog_callback save_as, dialog_callback minimize,
                        dialog_callback check_module, dialog_callback help, const char *culture,
                        const char *ini_path, const char *temp_project_dir, const char *project_file_name,
                        int is_demo, int is_result_logger, int quality)
{
    dialog_callback all[10] = { pv_module, horizon, wiring, system_check, new_project, save, save_as,
                                minimize, check_module, help };
    memcpy(callbacks, all, sizeof(all));
    strncpy(temp_dir, temp_project_dir ? temp_project_dir : "", sizeof(temp_dir) - 1);
    strncpy(project_file, project_file_name ? project_file_name : "", sizeof(project_file) - 1);
}

int main_window(void) __asm__("\"#74344\"");
int main_window(void) { return 0; }

void data_exchange_save(void) __asm__("\"#74472\"");
void data_exchange_save(void) { }

void data_exchange_save_as(void) __asm__("\"#74504\"");
void data_exchange_save_as(void) { }

void project_file_changed(const char *name) __asm__("\"#74536\"");
void project_file_changed(const char *name)
{
    strncpy(project_file, name ? name : "", sizeof(project_file) - 1);
}

void appl_state_changed(short state) __asm__("\"#74576\"");
void appl_state_changed(short state) { appl_state = state; }

/* Floating-point control word: nothing to reset on this platform; returns the (unchanged) word 0. */
unsigned int _controlfp(unsigned int value, unsigned int mask) { return 0; }

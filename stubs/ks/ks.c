/*
 * Stand-in for ks.dll, the native licence checker that QuareTix.Common.KsWrapper (011) calls.
 * The real library and its licences can't be had: this one knows no licence, so every check
 * answers "not registered" and the program runs in its demo mode. Its dialogs show nothing.
 * Built by ks.targets into libks.so next to the exe; the exe's config maps ".\dll\ks.dll" to it (Mono dllmap).
 */
#include <stdlib.h>
#include <string.h>

int Registered_Modul(int modul) { (void)modul; return 0; }

int isRegistered(char *exeName) { (void)exeName; return 0; }

void addDomain(char *domain, char *path) { (void)domain; (void)path; }

void setLang(char *lang) { (void)lang; }

void dialog(char *lang) { (void)lang; }

/* No registration data: an empty text, allocated for the caller's marshaller to free. */
void getRegistrationData(char **data) { *data = strdup(""); }

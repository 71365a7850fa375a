Placeholder for the CoCut macro for CorelDRAW (version 13); stands in for the maker's file.
